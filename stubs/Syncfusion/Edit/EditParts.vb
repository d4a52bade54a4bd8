' Stand-in for Syncfusion's Edit control (its helper objects), which can't be had here.

Namespace Syncfusion.Windows.Forms.Edit

    Public Class ContextChoiceItemSelectedEventArgs
        Inherits System.EventArgs

        Friend ReadOnly Item As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem

        Friend Sub New(ByVal item As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem)
            Me.Item = item
        End Sub
    End Class

    Public Class ContextChoiceTextInsertEventArgs
        Inherits System.EventArgs

        Friend Sub New(ByVal text As String)
            InsertText = text
        End Sub

        ''' <summary>The text that goes into the editor; handlers may change it.</summary>
        Public Property InsertText As String
    End Class

    Public Delegate Sub ContextMenuManager_AddMenuItem_Callback1(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>Fills the editor's context menu (handed to MenuFill handlers as sender).</summary>
    Public Class ContextMenuManager
        Friend ReadOnly Menu As System.Windows.Forms.ContextMenuStrip

        Friend Sub New(ByVal menu As System.Windows.Forms.ContextMenuStrip)
            Me.Menu = menu
        End Sub

        Public Sub AddMenuItem(ByVal text As String, ByVal handler As ContextMenuManager_AddMenuItem_Callback1)
            Dim item As New System.Windows.Forms.ToolStripMenuItem(text)
            If handler IsNot Nothing Then
                AddHandler item.Click, Sub(s As Object, e As System.EventArgs) handler(s, e)
            End If
            Menu.Items.Add(item)
        End Sub

        Public Sub AddSeparator()
            Menu.Items.Add(New System.Windows.Forms.ToolStripSeparator())
        End Sub

        Public Sub ClearMenu()
            Menu.Items.Clear()
        End Sub
    End Class

    Public Class EditControl_Bookmarks
        Friend ReadOnly Lines As New System.Collections.Generic.SortedSet(Of Integer)

        Public ReadOnly Property Count As Integer
            Get
                Return Lines.Count
            End Get
        End Property
    End Class

    ''' <summary>The editor's find state: the last text searched for.</summary>
    Public Class EditControl_FindControl
        Private ReadOnly _owner As EditControl
        Friend MatchCase As Boolean

        Friend Sub New(ByVal owner As EditControl)
            _owner = owner
        End Sub

        Public Property SearchText As String = ""

        Public Sub FindNext()
            _owner.FindNext()
        End Sub
    End Class

    ''' <summary>A line of the editor; ToString gives its text.</summary>
    Public Class EditControl_GetLine
        Private ReadOnly _text As String

        Friend Sub New(ByVal text As String)
            _text = text
        End Sub

        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    ''' <summary>The caret as line (1-based) and offset (0-based, each line break counted as two characters).</summary>
    Public Class EditControl_GetRealCursorPosition
        Private ReadOnly _line As Integer
        Private ReadOnly _offset As Integer

        Friend Sub New(ByVal line As Integer, ByVal offset As Integer)
            _line = line
            _offset = offset
        End Sub

        Public ReadOnly Property Line As Integer
            Get
                Return _line
            End Get
        End Property

        Public ReadOnly Property Offset As Integer
            Get
                Return _offset
            End Get
        End Property
    End Class

    ''' <summary>The editor's own key bindings (Ctrl+key commands); a removed key goes to the form instead.</summary>
    Public Class EditControl_KeyBinder
        Friend ReadOnly Removed As New System.Collections.Generic.HashSet(Of System.Windows.Forms.Keys)

        ''' <summary>
        ''' Only adds the key to Removed and unbinds nothing itself, unlike the library's
        ''' RemoveBinding, which drops the command bound to that key.
        ''' </summary>
        Public Sub RemoveBinding(ByVal key As System.Windows.Forms.Keys)
            Removed.Add(key)
        End Sub
    End Class

    Public Class EditControl_StatusBarSettings
        Private ReadOnly _coords As New EditControl_StatusBarSettings_CoordsPanel()
        Private ReadOnly _encoding As New EditControl_StatusBarSettings_EncodingPanel()
        Private ReadOnly _file As New EditControl_StatusBarSettings_FileNamePanel()
        Private ReadOnly _insert As New EditControl_StatusBarSettings_InsertPanel()
        Private ReadOnly _status As New EditControl_StatusBarSettings_StatusPanel()
        Private ReadOnly _text As New EditControl_StatusBarSettings_TextPanel()

        Public ReadOnly Property CoordsPanel As EditControl_StatusBarSettings_CoordsPanel
            Get
                Return _coords
            End Get
        End Property

        Public ReadOnly Property EncodingPanel As EditControl_StatusBarSettings_EncodingPanel
            Get
                Return _encoding
            End Get
        End Property

        Public ReadOnly Property FileNamePanel As EditControl_StatusBarSettings_FileNamePanel
            Get
                Return _file
            End Get
        End Property

        Public ReadOnly Property InsertPanel As EditControl_StatusBarSettings_InsertPanel
            Get
                Return _insert
            End Get
        End Property

        Public Property Offcie2007ColorScheme As Syncfusion.Windows.Forms.Office2007Theme
        Public Property Offcie2010ColorScheme As Syncfusion.Windows.Forms.Office2010Theme

        Public ReadOnly Property StatusPanel As EditControl_StatusBarSettings_StatusPanel
            Get
                Return _status
            End Get
        End Property

        Public ReadOnly Property TextPanel As EditControl_StatusBarSettings_TextPanel
            Get
                Return _text
            End Get
        End Property

        Public Property VisualStyle As Syncfusion.Windows.Forms.Tools.Controls.StatusBar.VisualStyle
    End Class

    Public Class EditControl_StatusBarSettings_CoordsPanel
        Public Property Width As Integer
    End Class

    Public Class EditControl_StatusBarSettings_EncodingPanel
        Public Property Width As Integer
    End Class

    Public Class EditControl_StatusBarSettings_FileNamePanel
        Public Property Width As Integer
    End Class

    Public Class EditControl_StatusBarSettings_InsertPanel
        Public Property Width As Integer
    End Class

    Public Class EditControl_StatusBarSettings_StatusPanel
        Public Property Visible As Boolean
        Public Property Width As Integer
    End Class

    Public Class EditControl_StatusBarSettings_TextPanel
        Public Property AutoSize As Boolean
        Public Property Width As Integer
    End Class

    Public Class EditControl_WhiteSpaceIndicators
        Public Property ShowNewLines As Boolean
        Public Property ShowSpaces As Boolean
        Public Property ShowTabs As Boolean
    End Class

    ''' <summary>An item of the context-choice list.</summary>
    Friend Class ContextChoiceItem
        Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem

        Private ReadOnly _text As String
        Friend ReadOnly Image As Object

        Friend Sub New(ByVal text As String, ByVal image As Object)
            _text = If(text, "")
            Me.Image = image
        End Sub

        Public Property BackColor As Object Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem.BackColor

        Public ReadOnly Property Text As String Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem.Text
            Get
                Return _text
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class

    Friend Class ContextChoiceItems
        Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController_Items

        Friend ReadOnly List As New System.Collections.Generic.List(Of ContextChoiceItem)

        Public Sub Add(ByVal text As String) Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController_Items.Add
            List.Add(New ContextChoiceItem(text, Nothing))
        End Sub

        Public Sub Add(ByVal text As String, ByVal image As Object) Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController_Items.Add
            List.Add(New ContextChoiceItem(text, image))
        End Sub

        Public Sub Clear() Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController_Items.Clear
            List.Clear()
        End Sub

        Public ReadOnly Property Count As Integer Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController_Items.Count
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem) Implements System.Collections.Generic.IEnumerable(Of Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem).GetEnumerator
            Return List.Cast(Of Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceItem)().ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The token in front of the place where the context-choice list dropped.</summary>
    Friend Class TextLexem
        Implements Syncfusion.Windows.Forms.Edit.Interfaces.ILexem

        Friend ReadOnly Text As String
        Friend ReadOnly Config As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem

        Friend Sub New(ByVal text As String, ByVal config As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem)
            Me.Text = text
            Me.Config = config
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>The context-choice list: items, images, and the lexem that dropped it.</summary>
    Friend Class ContextChoiceController
        Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController

        Private ReadOnly _items As New ContextChoiceItems()
        Private ReadOnly _images As New System.Collections.Generic.Dictionary(Of String, System.Drawing.Image)(StringComparer.OrdinalIgnoreCase)
        Friend Dropper As Object

        Public Sub AddImage(ByVal name As String, ByVal image As System.Drawing.Image) Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController.AddImage
            If name Is Nothing Then Return
            _images(name) = image
        End Sub

        Public Function Images(ByVal name As String) As Object Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController.Images
            Dim img As System.Drawing.Image = Nothing
            If name IsNot Nothing AndAlso _images.TryGetValue(name, img) Then Return img
            Return Nothing
        End Function

        Public ReadOnly Property Items As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController_Items Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController.Items
            Get
                Return _items
            End Get
        End Property

        Friend ReadOnly Property ItemList As System.Collections.Generic.List(Of ContextChoiceItem)
            Get
                Return _items.List
            End Get
        End Property

        Public ReadOnly Property LexemBeforeDropper As Object Implements Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController.LexemBeforeDropper
            Get
                Return Dropper
            End Get
        End Property
    End Class

    ''' <summary>A range of the editor's text (what EditControl.Selection gives).</summary>
    Friend Class TextRange
        Implements Syncfusion.Windows.Forms.Edit.Utils.ITextRange

        Private ReadOnly _top As TextPoint
        Private ReadOnly _bottom As TextPoint
        Private ReadOnly _start As Syncfusion.Windows.Forms.Edit.Utils.ITextRange_End
        Private ReadOnly _end As Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Start

        Friend Sub New(ByVal startOffset As Integer, ByVal startLine As Integer, ByVal startCol As Integer, ByVal endOffset As Integer, ByVal endLine As Integer, ByVal endCol As Integer)
            _start = New Syncfusion.Windows.Forms.Edit.Utils.ITextRange_End(startOffset, startLine, startCol)
            _end = New Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Start(endOffset, endLine, endCol)
            If startOffset <= endOffset Then
                _top = New TextPoint(startOffset, startLine, startCol)
                _bottom = New TextPoint(endOffset, endLine, endCol)
            Else
                _top = New TextPoint(endOffset, endLine, endCol)
                _bottom = New TextPoint(startOffset, startLine, startCol)
            End If
        End Sub

        Public ReadOnly Property Bottom As Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Bottom Implements Syncfusion.Windows.Forms.Edit.Utils.ITextRange.Bottom
            Get
                Return _bottom
            End Get
        End Property

        Public ReadOnly Property [End] As Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Start Implements Syncfusion.Windows.Forms.Edit.Utils.ITextRange.End
            Get
                Return _end
            End Get
        End Property

        Public ReadOnly Property Start As Syncfusion.Windows.Forms.Edit.Utils.ITextRange_End Implements Syncfusion.Windows.Forms.Edit.Utils.ITextRange.Start
            Get
                Return _start
            End Get
        End Property

        Public ReadOnly Property Top As Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Top Implements Syncfusion.Windows.Forms.Edit.Utils.ITextRange.Top
            Get
                Return _top
            End Get
        End Property
    End Class

    ''' <summary>A point of the text: offset in Text, line and column (1-based).</summary>
    Friend Class TextPoint
        Implements Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Top, Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Bottom

        Friend ReadOnly Offset As Integer
        Private ReadOnly _line As Integer
        Private ReadOnly _col As Integer

        Friend Sub New(ByVal offset As Integer, ByVal line As Integer, ByVal col As Integer)
            Me.Offset = offset
            _line = line
            _col = col
        End Sub

        Public ReadOnly Property VirtualColumn As Integer Implements Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Top.VirtualColumn, Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Bottom.VirtualColumn
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property VirtualLine As Integer Implements Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Top.VirtualLine, Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Bottom.VirtualLine
            Get
                Return _line
            End Get
        End Property
    End Class

End Namespace
