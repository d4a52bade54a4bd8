' Stand-in for Syncfusion's Edit control (EditControl), which can't be had here: a plain-text editor over RichTextBox.

Namespace Syncfusion.Windows.Forms.Edit

    ''' <summary>
    ''' A text editor. Lines and columns are 1-based; a column is a caret place (column 1 is before
    ''' the first character). Keyword colouring stays plain.
    ''' </summary>
    Public Class EditControl
        Inherits System.Windows.Forms.RichTextBox
        Implements System.ComponentModel.ISupportInitialize

        Public Event CanUndoRedoChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event ContextChoiceBeforeOpen(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Public Event ContextChoiceItemSelected(ByVal sender As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController, ByVal e As ContextChoiceItemSelectedEventArgs)
        Public Event ContextChoiceOpen(ByVal sender As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController)
        Public Event ContextChoiceSelectedTextInsert(ByVal sender As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController, ByVal e As ContextChoiceTextInsertEventArgs)
        Public Event ContextChoiceUpdate(ByVal sender As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController)
        Public Event CursorPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event MenuFill(ByVal sender As Object, ByVal e As System.EventArgs)

        Private ReadOnly _bookmarks As New EditControl_Bookmarks()
        Private ReadOnly _find As EditControl_FindControl
        Private ReadOnly _keys As New EditControl_KeyBinder()
        Private ReadOnly _status As New EditControl_StatusBarSettings()
        Private ReadOnly _white As New EditControl_WhiteSpaceIndicators()
        Private ReadOnly _controller As New ContextChoiceController()
        Private _language As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage
        Private ReadOnly _tabStops(31) As Integer

        ' undo/redo: whole-text states
        Private Structure EditState
            Public Text As String
            Public SelStart As Integer
            Public SelLength As Integer
        End Structure
        Private ReadOnly _undo As New System.Collections.Generic.List(Of EditState)
        Private ReadOnly _redo As New System.Collections.Generic.List(Of EditState)
        Private _last As EditState
        Private _lastPush As DateTime = DateTime.MinValue
        Private _lastWasTyping As Boolean
        Private _restoring As Boolean
        Private _typing As Boolean
        Private _modified As Boolean
        Private _caretAtStart As Boolean
        Private _settingSelection As Boolean
        Private _lastCaret As Integer = -1
        Private _initializing As Boolean

        ' context choice list
        Private _ccList As System.Windows.Forms.ListBox
        Private _ccStart As Integer = -1
        Private _pendingChar As String

        ' dialogs
        Private _findForm As System.Windows.Forms.Form

        ' line numbers
        Private _gutter As LineNumberGutter

        Public Sub New()
            MyBase.New()
            Me.SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
            _find = New EditControl_FindControl(Me)
            _language = NewLanguage(Syncfusion.Windows.Forms.Edit.Enums.KnownLanguages.SQL)
            Me.AcceptsTab = True
            Me.DetectUrls = False
            Me.HideSelection = False
            Me.WordWrap = False
            Me.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Both
            Me.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 10.0!)
            _last = CurrentState()
        End Sub

#Region "ISupportInitialize"
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            _initializing = False
        End Sub
#End Region

#Region "Plain settings (kept; the plain editor draws no margins, markers or splitters)"
        Public Property AllowZoom As Boolean = True
        Public Property AutoIndentMode As Object = Syncfusion.Windows.Forms.Edit.Enums.AutoIndentMode.None
        Public Property AutoScroll As Boolean = True
        Public Property ChangedLinesMarkingLineColor As System.Drawing.Color
        Public Property CodeSnipptSize As System.Drawing.Size
        Public Property ColumnGuideItems As Syncfusion.Windows.Forms.Edit.Utils.ColumnGuideItem()
        Public Property ColumnGuidesMeasuringFont As System.Drawing.Font
        Public Property Configurator As Syncfusion.Windows.Forms.Edit.Implementation.Config.Config
        Public Property ContextChoiceBackColor As System.Drawing.Color = System.Drawing.Color.White
        Public Property ContextChoiceBorderColor As System.Drawing.Color = System.Drawing.Color.Gray
        Public Property ContextChoiceForeColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
        Public Property ContextChoiceSize As System.Drawing.Size = New System.Drawing.Size(200, 200)
        Public Property ContextMenuEnabled As Boolean = True
        Public Property ContextPromptBackgroundBrush As Syncfusion.Drawing.BrushInfo
        Public Property ContextTooltipBackgroundBrush As Syncfusion.Drawing.BrushInfo
        Public Property CurrentLineHighlightColor As System.Drawing.Color
        Public Property EnableMD5 As Boolean
        Public Property EnableRTL As Boolean
        Public Property FlushUndoRedoOnSave As Boolean
        Public Property GroupUndo As Boolean = True
        Public Property HighlightCurrentLine As Boolean
        Public Property IndicatorMarginBackColor As System.Drawing.Color
        Public Property LineNumbersColor As System.Drawing.Color = System.Drawing.Color.Teal
        Public Property LineNumbersFont As System.Drawing.Font
        Public Property MarkChangedLines As Boolean
        Public Property MarkLineWrapping As Boolean
        Public Property MarkWrappedLines As Boolean
        Public Property RenderRightToLeft As Boolean
        Public Property SavedLinesMarkingLineColor As System.Drawing.Color
        Public Property SaveOnClose As Boolean
        Public Property SelectionMarginForegroundColor As System.Drawing.Color
        Public Property SelectionMode As Syncfusion.Windows.Forms.Edit.Enums.SelectionModes
        Public Property SelectionTextColor As System.Drawing.Color
        Public Property ShowColumnGuides As Boolean
        Public Property ShowEndOfLine As Boolean
        Public Property ShowHorizontalSplitters As Boolean
        Public Property ShowVerticalSplitters As Boolean
        Public Property ShowWhitespaces As Boolean
        Public Property SpaceBetweenLines As Single
        Public Property UseTabs As Boolean = True
        Public Property UseTabStops As Boolean
        Public Property UseXPStyleBorder As Boolean
        Public Property VisualColumn As Integer = 1
        Public Property VScrollMode As ScrollMode

        Public ReadOnly Property Bookmarks As EditControl_Bookmarks
            Get
                Return _bookmarks
            End Get
        End Property

        Public ReadOnly Property FindControl As EditControl_FindControl
            Get
                Return _find
            End Get
        End Property

        Public ReadOnly Property KeyBinder As EditControl_KeyBinder
            Get
                Return _keys
            End Get
        End Property

        Public ReadOnly Property StatusBarSettings As EditControl_StatusBarSettings
            Get
                Return _status
            End Get
        End Property

        Public ReadOnly Property WhiteSpaceIndicators As EditControl_WhiteSpaceIndicators
            Get
                Return _white
            End Get
        End Property

        Public ReadOnly Property ContextChoiceController As Syncfusion.Windows.Forms.Edit.Interfaces.IContextChoiceController
            Get
                Return _controller
            End Get
        End Property

        ''' <summary>The editor's language (ConfigLanguage): formats and lexems.</summary>
        Public ReadOnly Property Language As Object
            Get
                Return _language
            End Get
        End Property

        Private _background As Syncfusion.Drawing.BrushInfo
        Public Property BackgroundColor As Syncfusion.Drawing.BrushInfo
            Get
                Return _background
            End Get
            Set(ByVal value As Syncfusion.Drawing.BrushInfo)
                _background = value
                If value IsNot Nothing Then Me.BackColor = value.BackColor
            End Set
        End Property

        Private _tabSize As Integer = 4
        Public Property TabSize As Integer
            Get
                Return _tabSize
            End Get
            Set(ByVal value As Integer)
                _tabSize = Math.Max(1, value)
                ApplyTabs()
            End Set
        End Property

        Public Property TabStopsArray(ByVal index As Integer) As Integer
            Get
                If index < 0 OrElse index > _tabStops.Length - 1 Then Return 0
                Return _tabStops(index)
            End Get
            Set(ByVal value As Integer)
                If index < 0 OrElse index > _tabStops.Length - 1 Then Return
                _tabStops(index) = value
                ApplyTabs()
            End Set
        End Property

        Private _showH As Boolean = True
        Public Property ShowHorizontalScroller As Boolean
            Get
                Return _showH
            End Get
            Set(ByVal value As Boolean)
                _showH = value
                ApplyScrollBars()
            End Set
        End Property

        Private _showV As Boolean = True
        Public Property ShowVerticalScroller As Boolean
            Get
                Return _showV
            End Get
            Set(ByVal value As Boolean)
                _showV = value
                ApplyScrollBars()
            End Set
        End Property

        Private Sub ApplyScrollBars()
            If _showH AndAlso _showV Then
                Me.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Both
            ElseIf _showH Then
                Me.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal
            ElseIf _showV Then
                Me.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
            Else
                Me.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
            End If
        End Sub

        ''' <summary>Tab stops: the custom stops when UseTabStops is on, else every TabSize characters.</summary>
        Private Sub ApplyTabs()
            Try
                Dim cw As Integer = CharWidth()
                Dim stops As New System.Collections.Generic.List(Of Integer)
                If UseTabStops Then
                    For Each t As Integer In _tabStops
                        If t > 0 Then stops.Add(t * cw)
                    Next
                End If
                If stops.Count = 0 Then
                    For i As Integer = 1 To 32
                        stops.Add(i * _tabSize * cw)
                    Next
                End If
                Dim keepStart As Integer = Me.SelectionStart
                Dim keepLen As Integer = Me.SelectionLength
                _settingSelection = True
                MyBase.SelectAll()
                Me.SelectionTabs = stops.ToArray()
                MyBase.Select(keepStart, keepLen)
                _settingSelection = False
            Catch
                _settingSelection = False
            End Try
        End Sub

        Private Function CharWidth() As Integer
            Try
                Return Math.Max(1, System.Windows.Forms.TextRenderer.MeasureText("MMMMMMMMMM", Me.Font).Width \ 10)
            Catch
                Return 8
            End Try
        End Function

        Private _showLineNumbers As Boolean
        Public Property ShowLineNumbers As Boolean
            Get
                Return _showLineNumbers
            End Get
            Set(ByVal value As Boolean)
                _showLineNumbers = value
                UpdateGutter()
            End Set
        End Property
#End Region

#Region "Text model: lines and columns"
        ''' <summary>Start offsets (in Text) and lengths of all lines.</summary>
        Private Sub LineTable(ByVal t As String, ByRef starts As System.Collections.Generic.List(Of Integer), ByRef lens As System.Collections.Generic.List(Of Integer))
            starts = New System.Collections.Generic.List(Of Integer)
            lens = New System.Collections.Generic.List(Of Integer)
            Dim s As Integer = 0
            Dim i As Integer = 0
            While i < t.Length
                Dim c As Char = t(i)
                If c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    starts.Add(s)
                    lens.Add(i - s)
                    If c = ControlChars.Cr AndAlso i + 1 < t.Length AndAlso t(i + 1) = ControlChars.Lf Then i += 1
                    s = i + 1
                End If
                i += 1
            End While
            starts.Add(s)
            lens.Add(t.Length - s)
        End Sub

        ' the line table of the text, made again only after the text changed
        Private _ver As Integer
        Private _cVer As Integer = -1
        Private _cText As String
        Private _cStarts As System.Collections.Generic.List(Of Integer)
        Private _cLens As System.Collections.Generic.List(Of Integer)
        Private _cLines As String()

        Private Sub EnsureLineTable()
            If _cVer = _ver AndAlso _cText IsNot Nothing Then Return
            _cText = MyBase.Text
            LineTable(_cText, _cStarts, _cLens)
            Dim r(_cStarts.Count - 1) As String
            For i As Integer = 0 To _cStarts.Count - 1
                r(i) = _cText.Substring(_cStarts(i), _cLens(i))
            Next
            _cLines = r
            _cVer = _ver
        End Sub

        ''' <summary>The lines of the text (a copy).</summary>
        Private Function AllLines() As String()
            EnsureLineTable()
            Return DirectCast(_cLines.Clone(), String())
        End Function

        Private ReadOnly Property LineCount As Integer
            Get
                EnsureLineTable()
                Return _cLines.Length
            End Get
        End Property

        ''' <summary>The lines of the text (split at CR LF, LF or CR).</summary>
        Public Shadows Property Lines As String()
            Get
                Return AllLines()
            End Get
            Set(ByVal value As String())
                Me.Text = If(value Is Nothing, "", String.Join(NewLineText(), value))
            End Set
        End Property

        ''' <summary>The line break the text already uses (CR LF when it has none yet).</summary>
        Private Function NewLineText() As String
            Dim t As String = Me.Text
            Dim i As Integer = t.IndexOf(ControlChars.Lf)
            If i > 0 AndAlso t(i - 1) = ControlChars.Cr Then Return vbCrLf
            If i >= 0 Then Return vbLf
            Return vbCrLf
        End Function

        ''' <summary>Offset in Text of a line and column (1-based), kept inside the text.</summary>
        Friend Function OffsetOf(ByVal line As Integer, ByVal col As Integer) As Integer
            EnsureLineTable()
            Dim starts As System.Collections.Generic.List(Of Integer) = _cStarts
            Dim lens As System.Collections.Generic.List(Of Integer) = _cLens
            If line < 1 Then line = 1
            If line > starts.Count Then
                line = starts.Count
                col = lens(line - 1) + 1
            End If
            If col < 1 Then col = 1
            If col > lens(line - 1) + 1 Then col = lens(line - 1) + 1
            Return starts(line - 1) + col - 1
        End Function

        ''' <summary>Line and column (1-based) of an offset in Text.</summary>
        Friend Sub LineColOf(ByVal offset As Integer, ByRef line As Integer, ByRef col As Integer)
            EnsureLineTable()
            Dim starts As System.Collections.Generic.List(Of Integer) = _cStarts
            Dim lens As System.Collections.Generic.List(Of Integer) = _cLens
            If offset < 0 Then offset = 0
            ' last line whose start is at or before the offset
            Dim lo As Integer = 0
            Dim hi As Integer = starts.Count - 1
            While lo < hi
                Dim m As Integer = (lo + hi + 1) \ 2
                If starts(m) <= offset Then lo = m Else hi = m - 1
            End While
            line = lo + 1
            col = Math.Max(0, Math.Min(offset - starts(lo), lens(lo))) + 1
        End Sub

        ''' <summary>The caret offset: the end of a selection unless it was made backwards.</summary>
        Private Function CaretOffset() As Integer
            If Me.SelectionLength > 0 AndAlso Not _caretAtStart Then Return Me.SelectionStart + Me.SelectionLength
            Return Me.SelectionStart
        End Function

        Private Sub SetCaret(ByVal offset As Integer)
            _settingSelection = True
            _caretAtStart = False
            MyBase.Select(Math.Max(0, Math.Min(offset, Me.TextLength)), 0)
            _settingSelection = False
            MyBase.ScrollToCaret()
            CheckCaretMoved()
        End Sub

        ''' <summary>Selects from anchor to caret (offsets); the caret may come first.</summary>
        Private Sub SelectOffsets(ByVal anchor As Integer, ByVal caret As Integer)
            Dim n As Integer = Me.TextLength
            anchor = Math.Max(0, Math.Min(anchor, n))
            caret = Math.Max(0, Math.Min(caret, n))
            _settingSelection = True
            MyBase.Select(Math.Min(anchor, caret), Math.Abs(caret - anchor))
            _caretAtStart = caret < anchor
            _settingSelection = False
            CheckCaretMoved()
        End Sub

        Public ReadOnly Property CurrentLine As Long
            Get
                Dim l, c As Integer
                LineColOf(CaretOffset(), l, c)
                Return l
            End Get
        End Property

        Public ReadOnly Property CurrentColumn As Integer
            Get
                Dim l, c As Integer
                LineColOf(CaretOffset(), l, c)
                Return c
            End Get
        End Property

        Public ReadOnly Property CurrentLineText As String
            Get
                Return GetLineText(CurrentLine)
            End Get
        End Property

        ''' <summary>The caret as a point: X = column, Y = line (1-based).</summary>
        Public Property CurrentPosition As System.Drawing.Point
            Get
                Dim l, c As Integer
                LineColOf(CaretOffset(), l, c)
                Return New System.Drawing.Point(c, l)
            End Get
            Set(ByVal value As System.Drawing.Point)
                SetCaret(OffsetOf(value.Y, value.X))
            End Set
        End Property

        ''' <summary>The character just after the caret ("" at the end of a line).</summary>
        Public ReadOnly Property GetCurrentCharacter As String
            Get
                Dim o As Integer = CaretOffset()
                Dim t As String = Me.Text
                If o >= t.Length Then Return ""
                Dim ch As Char = t(o)
                If ch = ControlChars.Cr OrElse ch = ControlChars.Lf Then Return ""
                Return ch.ToString()
            End Get
        End Property

        Public ReadOnly Property GetRealCursorPosition As EditControl_GetRealCursorPosition
            Get
                Dim l, c As Integer
                LineColOf(CaretOffset(), l, c)
                Return New EditControl_GetRealCursorPosition(l, CrLfOffset(l, c))
            End Get
        End Property

        ''' <summary>Offset of a place when every line break counts as two characters (CR LF).</summary>
        Private Function CrLfOffset(ByVal line As Integer, ByVal col As Integer) As Integer
            EnsureLineTable()
            Dim o As Integer = 0
            For i As Integer = 0 To Math.Min(line - 1, _cLines.Length) - 1
                o += _cLines(i).Length + 2
            Next
            Return o + col - 1
        End Function

        Public Function ConvertVirtualPositionToOffset(ByVal position As System.Drawing.Point) As Long
            Dim l, c As Integer
            LineColOf(OffsetOf(position.Y, position.X), l, c)
            Return CrLfOffset(l, c)
        End Function

        ''' <summary>The text of a line (1-based); "" for a line that does not exist.</summary>
        Public Function GetLineText(ByVal line As Object) As String
            Dim n As Integer
            Try
                n = CInt(line)
            Catch
                Return ""
            End Try
            EnsureLineTable()
            If n < 1 OrElse n > _cLines.Length Then Return ""
            Return _cLines(n - 1)
        End Function

        Public Function GetLine(ByVal line As Integer) As EditControl_GetLine
            Return New EditControl_GetLine(GetLineText(line))
        End Function

        ''' <summary>The selection, or Nothing when nothing is selected.</summary>
        Public ReadOnly Property Selection As Syncfusion.Windows.Forms.Edit.Utils.ITextRange
            Get
                If Me.SelectionLength = 0 Then Return Nothing
                Dim a As Integer = Me.SelectionStart
                Dim b As Integer = Me.SelectionStart + Me.SelectionLength
                If _caretAtStart Then
                    Dim x As Integer = a : a = b : b = x
                End If
                Dim l1, c1, l2, c2 As Integer
                LineColOf(a, l1, c1)
                LineColOf(b, l2, c2)
                Return New TextRange(a, l1, c1, b, l2, c2)
            End Get
        End Property

        ''' <summary>Selects from (startColumn, startLine) to (endColumn, endLine); the caret goes to the end.</summary>
        Public Sub SetSelection(ByVal startColumn As Object, ByVal startLine As Object, ByVal endColumn As Integer, ByVal endLine As Object)
            SelectOffsets(OffsetOf(CInt(startLine), CInt(startColumn)), OffsetOf(CInt(endLine), endColumn))
        End Sub

        ''' <summary>Selects the text of a line (without its line break).</summary>
        Public Sub SelectLine(ByVal line As Long)
            Dim l As Integer = CInt(Math.Max(1, line))
            Dim a As Integer = OffsetOf(l, 1)
            SelectOffsets(a, a + GetLineText(l).Length)
        End Sub

        Public Sub ResetSelection()
            SetCaret(CaretOffset())
        End Sub

        ''' <summary>Inserts text at a line and column; the caret goes after it.</summary>
        Public Sub InsertText(ByVal line As Object, ByVal column As Integer, ByVal text As String)
            Dim o As Integer = OffsetOf(CInt(line), column)
            ReplaceRange(o, o, text)
        End Sub

        Public Sub DeleteText(ByVal top As Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Top, ByVal bottom As Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Bottom)
            Dim a As Integer = OffsetOf(top.VirtualLine, top.VirtualColumn)
            Dim b As Integer = OffsetOf(bottom.VirtualLine, bottom.VirtualColumn)
            ReplaceRange(Math.Min(a, b), Math.Max(a, b), "")
        End Sub

        ''' <summary>Replaces the text between two offsets and puts the caret after the new text.</summary>
        Private Sub ReplaceRange(ByVal a As Integer, ByVal b As Integer, ByVal text As String)
            If text Is Nothing Then text = ""
            _settingSelection = True
            MyBase.Select(a, b - a)
            MyBase.SelectedText = text
            _settingSelection = False
            SetCaret(a + text.Length)
        End Sub

        Public Sub MoveToBeginning()
            SetCaret(0)
        End Sub

        Public Sub MoveToEnd()
            SetCaret(Me.TextLength)
        End Sub

        Public Sub MoveToLineEnd()
            Dim l As Integer = CInt(CurrentLine)
            SetCaret(OffsetOf(l, GetLineText(l).Length + 1))
        End Sub

        ''' <summary>Moves the caret to the start of the next word.</summary>
        Public Sub MoveRightWord()
            Dim t As String = Me.Text
            Dim o As Integer = CaretOffset()
            While o < t.Length AndAlso (Char.IsLetterOrDigit(t(o)) OrElse t(o) = "_"c)
                o += 1
            End While
            While o < t.Length AndAlso Char.IsWhiteSpace(t(o)) AndAlso t(o) <> ControlChars.Cr AndAlso t(o) <> ControlChars.Lf
                o += 1
            End While
            If o = CaretOffset() AndAlso o < t.Length Then o += 1
            SetCaret(o)
        End Sub

        ''' <summary>From "(" at the caret (or inside brackets), the caret goes to the matching ")".</summary>
        Public Sub JumpToIndentBlockEnd()
            Dim t As String = Me.Text
            Dim o As Integer = CaretOffset()
            Dim i As Integer = If(o < t.Length AndAlso t(o) = "("c, o + 1, o)
            Dim depth As Integer = 0
            While i < t.Length
                If t(i) = "("c Then
                    depth += 1
                ElseIf t(i) = ")"c Then
                    If depth = 0 Then
                        SetCaret(i)
                        Return
                    End If
                    depth -= 1
                End If
                i += 1
            End While
        End Sub

        ''' <summary>From ")" at the caret (or inside brackets), the caret goes to the matching "(".</summary>
        Public Sub JumpToIndentBlockStart()
            Dim t As String = Me.Text
            Dim o As Integer = CaretOffset()
            Dim i As Integer = o - 1
            Dim depth As Integer = 0
            While i >= 0
                If t(i) = ")"c Then
                    depth += 1
                ElseIf t(i) = "("c Then
                    If depth = 0 Then
                        SetCaret(i)
                        Return
                    End If
                    depth -= 1
                End If
                i -= 1
            End While
        End Sub
#End Region

#Region "Comments"
        Public Sub CommentLine(ByVal line As Long)
            Dim l As Integer = CInt(line)
            If l < 1 OrElse l > LineCount Then Return
            Dim o As Integer = OffsetOf(l, 1)
            ReplaceRange(o, o, "--")
        End Sub

        Public Sub UnCommentLine(ByVal line As Long)
            Dim l As Integer = CInt(line)
            Dim t As String = GetLineText(l)
            Dim lead As Integer = t.Length - t.TrimStart().Length
            If t.Substring(lead).StartsWith("--") Then
                Dim o As Integer = OffsetOf(l, lead + 1)
                ReplaceRange(o, o + 2, "")
            End If
        End Sub

        Public Sub CommentSelection()
            Dim r As Syncfusion.Windows.Forms.Edit.Utils.ITextRange = Selection
            If r Is Nothing Then
                CommentLine(CurrentLine)
                Return
            End If
            For l As Integer = r.Bottom.VirtualLine To r.Top.VirtualLine Step -1
                If l = r.Bottom.VirtualLine AndAlso r.Bottom.VirtualColumn = 1 AndAlso l > r.Top.VirtualLine Then Continue For
                CommentLine(l)
            Next
        End Sub

        Public Sub UncommentSelection()
            Dim r As Syncfusion.Windows.Forms.Edit.Utils.ITextRange = Selection
            If r Is Nothing Then
                UnCommentLine(CurrentLine)
                Return
            End If
            For l As Integer = r.Bottom.VirtualLine To r.Top.VirtualLine Step -1
                UnCommentLine(l)
            Next
        End Sub
#End Region

#Region "Bookmarks"
        Public Sub BookmarkToggle()
            Dim l As Integer = CInt(CurrentLine)
            If Not _bookmarks.Lines.Remove(l) Then _bookmarks.Lines.Add(l)
        End Sub

        Public Sub BookmarkNext()
            If _bookmarks.Count = 0 Then Return
            Dim l As Integer = CInt(CurrentLine)
            Dim target As Integer = _bookmarks.Lines.Min
            For Each b As Integer In _bookmarks.Lines
                If b > l Then
                    target = b
                    Exit For
                End If
            Next
            SetCaret(OffsetOf(target, 1))
        End Sub

        Public Sub BookmarkPrevious()
            If _bookmarks.Count = 0 Then Return
            Dim l As Integer = CInt(CurrentLine)
            Dim target As Integer = _bookmarks.Lines.Max
            For Each b As Integer In _bookmarks.Lines.Reverse()
                If b < l Then
                    target = b
                    Exit For
                End If
            Next
            SetCaret(OffsetOf(target, 1))
        End Sub
#End Region

#Region "Undo / redo / modified"
        Private Function CurrentState() As EditState
            Dim s As New EditState()
            s.Text = Me.Text
            s.SelStart = Me.SelectionStart
            s.SelLength = Me.SelectionLength
            Return s
        End Function

        Public Shadows ReadOnly Property CanUndo As Boolean
            Get
                Return _undo.Count > 0
            End Get
        End Property

        Public Shadows ReadOnly Property CanRedo As Boolean
            Get
                Return _redo.Count > 0
            End Get
        End Property

        Public Shadows Sub Undo()
            If _undo.Count = 0 Then Return
            _redo.Add(CurrentState())
            Dim s As EditState = _undo(_undo.Count - 1)
            _undo.RemoveAt(_undo.Count - 1)
            Restore(s)
        End Sub

        Public Shadows Sub Redo()
            If _redo.Count = 0 Then Return
            _undo.Add(CurrentState())
            Dim s As EditState = _redo(_redo.Count - 1)
            _redo.RemoveAt(_redo.Count - 1)
            Restore(s)
        End Sub

        Private Sub Restore(ByVal s As EditState)
            _restoring = True
            Try
                MyBase.Text = s.Text
                _settingSelection = True
                MyBase.Select(Math.Min(s.SelStart, Me.TextLength), s.SelLength)
                _settingSelection = False
                _last = CurrentState()
                _modified = True
            Finally
                _restoring = False
            End Try
            _lastWasTyping = False
            RaiseEvent CanUndoRedoChanged(Me, System.EventArgs.Empty)
            CheckCaretMoved()
        End Sub

        ''' <summary>Forgets the undo and redo history.</summary>
        Public Sub ResetUndoInfo()
            _undo.Clear()
            _redo.Clear()
            _last = CurrentState()
            RaiseEvent CanUndoRedoChanged(Me, System.EventArgs.Empty)
        End Sub

        ''' <summary>True once the text was changed since it was set by code, loaded or saved.</summary>
        Public ReadOnly Property IsModified As Boolean
            Get
                Return _modified
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                _modified = False
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
            _ver += 1
            If Not _restoring Then
                Dim now As DateTime = DateTime.Now
                Dim cur As String = Me.Text
                If _last.Text IsNot Nothing AndAlso cur <> _last.Text Then
                    Dim typingNow As Boolean = _typing AndAlso Math.Abs(cur.Length - _last.Text.Length) = 1
                    Dim merge As Boolean = GroupUndo AndAlso typingNow AndAlso _lastWasTyping AndAlso (now - _lastPush).TotalMilliseconds < 1500 AndAlso _undo.Count > 0
                    If Not merge Then
                        _undo.Add(_last)
                        While _undo.Count > If(cur.Length > 200000, 20, 500)
                            _undo.RemoveAt(0)
                        End While
                    End If
                    _lastPush = now
                    _lastWasTyping = typingNow
                    Dim hadRedo As Boolean = _redo.Count > 0
                    _redo.Clear()
                    If _focusedEdit() Then _modified = True
                    RaiseEvent CanUndoRedoChanged(Me, System.EventArgs.Empty)
                End If
                _last.Text = cur
                _last.SelStart = Me.SelectionStart
                _last.SelLength = Me.SelectionLength
            End If
            MyBase.OnTextChanged(e)
            If _gutter IsNot Nothing Then _gutter.Invalidate()
            If _pendingChar IsNot Nothing Then
                Dim c As String = _pendingChar
                _pendingChar = Nothing
                AfterCharTyped(c)
            ElseIf _ccList IsNot Nothing Then
                UpdateContextChoice()
            End If
        End Sub

        ''' <summary>Text changed by the user or by code after the editor was set up counts as a change.</summary>
        Private Function _focusedEdit() As Boolean
            Return Not _initializing
        End Function
#End Region

#Region "Caret and selection events"
        Protected Overrides Sub OnSelectionChanged(ByVal e As System.EventArgs)
            If Not _settingSelection Then _caretAtStart = False
            If Not _restoring Then _last.SelStart = Me.SelectionStart : _last.SelLength = Me.SelectionLength
            MyBase.OnSelectionChanged(e)
            CheckCaretMoved()
        End Sub

        Private Sub CheckCaretMoved()
            If _settingSelection Then Return
            Dim c As Integer = CaretOffset()
            If c <> _lastCaret Then
                _lastCaret = c
                RaiseEvent CursorPositionChanged(Me, System.EventArgs.Empty)
                If _ccList IsNot Nothing AndAlso (c < _ccStart) Then CloseContextChoice()
            End If
        End Sub
#End Region

#Region "Keyboard"
        Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
            If ListKey(keyData) Then Return True
            If _keys.Removed.Contains(keyData) Then Return MyBase.ProcessCmdKey(msg, keyData)
            Select Case keyData
                Case System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z, System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y,
                     System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F, System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H,
                     System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G, System.Windows.Forms.Keys.F3,
                     System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Space
                    ' a menu item of the form with this shortcut comes before the editor's own binding
                    If FormShortcut(keyData) Then Return True
            End Select
            Select Case keyData
                Case System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z
                    Undo()
                    Return True
                Case System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y
                    Redo()
                    Return True
                Case System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F
                    ShowFindDialog()
                    Return True
                Case System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H
                    ShowReplaceDialog()
                    Return True
                Case System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G
                    ShowGoToDialog()
                    Return True
                Case System.Windows.Forms.Keys.F3
                    FindNext()
                    Return True
                Case System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Space
                    ShowContextChoice()
                    Return True
            End Select
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        ''' <summary>Clicks the form's enabled menu item that has this shortcut; True when there was one.</summary>
        Private Function FormShortcut(ByVal keyData As System.Windows.Forms.Keys) As Boolean
            Dim f As System.Windows.Forms.Form = Me.FindForm()
            If f Is Nothing Then Return False
            Dim item As System.Windows.Forms.ToolStripMenuItem = FindShortcut(f.Controls, keyData)
            If item Is Nothing AndAlso f.MdiParent IsNot Nothing Then item = FindShortcut(f.MdiParent.Controls, keyData)
            If item Is Nothing Then Return False
            item.PerformClick()
            Return True
        End Function

        Private Shared Function FindShortcut(ByVal controls As System.Windows.Forms.Control.ControlCollection, ByVal keyData As System.Windows.Forms.Keys) As System.Windows.Forms.ToolStripMenuItem
            For Each c As System.Windows.Forms.Control In controls
                Dim ts As System.Windows.Forms.ToolStrip = TryCast(c, System.Windows.Forms.ToolStrip)
                If ts IsNot Nothing AndAlso Not TypeOf ts Is System.Windows.Forms.ToolStripDropDown Then
                    Dim found As System.Windows.Forms.ToolStripMenuItem = FindShortcutItem(ts.Items, keyData)
                    If found IsNot Nothing Then Return found
                ElseIf c.HasChildren AndAlso Not TypeOf c Is System.Windows.Forms.Form Then
                    Dim found As System.Windows.Forms.ToolStripMenuItem = FindShortcut(c.Controls, keyData)
                    If found IsNot Nothing Then Return found
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function FindShortcutItem(ByVal items As System.Windows.Forms.ToolStripItemCollection, ByVal keyData As System.Windows.Forms.Keys) As System.Windows.Forms.ToolStripMenuItem
            For Each it As System.Windows.Forms.ToolStripItem In items
                Dim mi As System.Windows.Forms.ToolStripMenuItem = TryCast(it, System.Windows.Forms.ToolStripMenuItem)
                If mi Is Nothing Then Continue For
                If mi.ShortcutKeys = keyData AndAlso mi.Enabled Then Return mi
                If mi.HasDropDownItems Then
                    Dim found As System.Windows.Forms.ToolStripMenuItem = FindShortcutItem(mi.DropDownItems, keyData)
                    If found IsNot Nothing Then Return found
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Keys that work the open context-choice list; True when the key was used.</summary>
        Private Function ListKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
            If _ccList IsNot Nothing Then
                Select Case keyData
                    Case System.Windows.Forms.Keys.Up
                        If _ccList.SelectedIndex > 0 Then _ccList.SelectedIndex -= 1
                        Return True
                    Case System.Windows.Forms.Keys.Down
                        If _ccList.SelectedIndex < _ccList.Items.Count - 1 Then _ccList.SelectedIndex += 1
                        Return True
                    Case System.Windows.Forms.Keys.PageUp
                        _ccList.SelectedIndex = Math.Max(0, _ccList.SelectedIndex - 8)
                        Return True
                    Case System.Windows.Forms.Keys.PageDown
                        _ccList.SelectedIndex = Math.Min(_ccList.Items.Count - 1, _ccList.SelectedIndex + 8)
                        Return True
                    Case System.Windows.Forms.Keys.Enter, System.Windows.Forms.Keys.Tab
                        CommitContextChoice()
                        Return True
                    Case System.Windows.Forms.Keys.Escape
                        CloseContextChoice()
                        Return True
                End Select
            End If
            Return False
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Me.ReadOnly Then Return
            If Not Char.IsControl(e.KeyChar) Then
                _pendingChar = e.KeyChar.ToString()
                _typing = True
            ElseIf e.KeyChar = ControlChars.Cr AndAlso IndentMode() <> 0 Then
                ' block indent: the new line starts with the previous line's indent
                Dim prev As String = GetLineText(CurrentLine)
                Dim indent As String = prev.Substring(0, prev.Length - prev.TrimStart(" "c, ControlChars.Tab).Length)
                If indent <> "" Then
                    e.Handled = True
                    Dim o As Integer = CaretOffset()
                    ReplaceRange(Me.SelectionStart, Me.SelectionStart + Me.SelectionLength, NewLineText() & indent)
                End If
            End If
        End Sub

        Private Function IndentMode() As Integer
            Try
                Return CInt(AutoIndentMode)
            Catch
                Return 0
            End Try
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            _typing = False
            If ListKey(e.KeyData) Then
                e.Handled = True
                e.SuppressKeyPress = True
                Return
            End If
            If e.KeyCode = System.Windows.Forms.Keys.Tab AndAlso Not e.Control AndAlso Not UseTabs AndAlso Not Me.ReadOnly Then
                ' tabs typed as spaces up to the next tab stop
                Dim col As Integer = CurrentColumn
                Dim n As Integer = _tabSize - ((col - 1) Mod _tabSize)
                ReplaceRange(Me.SelectionStart, Me.SelectionStart + Me.SelectionLength, New String(" "c, n))
                e.Handled = True
                e.SuppressKeyPress = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
            _typing = False
            MyBase.OnKeyUp(e)
            CheckCaretMoved()
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(mevent)
            CheckCaretMoved()
            If mevent.Button = System.Windows.Forms.MouseButtons.Right AndAlso ContextMenuEnabled AndAlso Me.ContextMenuStrip Is Nothing Then
                Dim menu As New System.Windows.Forms.ContextMenuStrip()
                Dim mgr As New ContextMenuManager(menu)
                Dim hasHandlers As Boolean = MenuFillEvent IsNot Nothing
                If hasHandlers Then
                    RaiseEvent MenuFill(mgr, System.EventArgs.Empty)
                Else
                    mgr.AddMenuItem("Cut", Sub(s, a) Cut())
                    mgr.AddMenuItem("Copy", Sub(s, a) Copy())
                    mgr.AddMenuItem("Paste", Sub(s, a) Paste())
                    mgr.AddSeparator()
                    mgr.AddMenuItem("Select All", Sub(s, a) SelectAll())
                End If
                If menu.Items.Count > 0 Then menu.Show(Me, mevent.Location)
            End If
        End Sub
#End Region

#Region "Context choice (completion list)"
        Private Sub AfterCharTyped(ByVal c As String)
            _typing = False
            If _ccList IsNot Nothing Then
                If c.Length = 1 AndAlso Not (Char.IsLetterOrDigit(c(0)) OrElse c = "_") Then
                    CloseContextChoice()
                Else
                    UpdateContextChoice()
                    Return
                End If
            End If
            Dim lex As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem = Nothing
            If _language IsNot Nothing Then lex = _language.DropperFor(c)
            If lex IsNot Nothing Then
                OpenContextChoice(New TextLexem(c, lex))
            End If
        End Sub

        ''' <summary>Opens the context-choice list at the caret (handlers fill it).</summary>
        Public Sub ShowContextChoice()
            Dim t As String = Me.Text
            Dim o As Integer = CaretOffset()
            Dim dropper As Object = Nothing
            Dim wordStart As Integer = o
            If o > 0 AndAlso o <= t.Length Then
                Dim prev As String = t(o - 1).ToString()
                Dim lex As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem = Nothing
                If _language IsNot Nothing Then lex = _language.DropperFor(prev)
                If lex IsNot Nothing Then
                    dropper = New TextLexem(prev, lex)
                ElseIf Not Char.IsWhiteSpace(t(o - 1)) Then
                    Dim s As Integer = o
                    While s > 0 AndAlso (Char.IsLetterOrDigit(t(s - 1)) OrElse t(s - 1) = "_"c)
                        s -= 1
                    End While
                    dropper = New TextLexem(If(s < o, t.Substring(s, o - s), prev), Nothing)
                    wordStart = s
                End If
            End If
            OpenContextChoice(dropper, wordStart)
        End Sub

        ''' <summary>Opens the list; the text from start to the caret is what a chosen item replaces.</summary>
        Private Sub OpenContextChoice(ByVal dropper As Object, Optional ByVal start As Integer = -1)
            CloseContextChoice()
            _controller.Dropper = dropper
            Dim ce As New System.ComponentModel.CancelEventArgs(False)
            RaiseEvent ContextChoiceBeforeOpen(Me, ce)
            If ce.Cancel Then Return
            _controller.Items.Clear()
            RaiseEvent ContextChoiceOpen(_controller)
            If _controller.Items.Count = 0 Then Return
            _ccStart = If(start >= 0 AndAlso start <= CaretOffset(), start, CaretOffset())
            ShowList()
        End Sub

        Private Sub ShowList()
            Dim lb As New System.Windows.Forms.ListBox()
            lb.IntegralHeight = False
            lb.TabStop = False
            lb.BackColor = ContextChoiceBackColor
            lb.ForeColor = ContextChoiceForeColor
            lb.Font = Me.Font
            lb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            For Each it As ContextChoiceItem In _controller.ItemList
                lb.Items.Add(it)
                If TypeOf it.BackColor Is System.Drawing.Color Then lb.BackColor = DirectCast(it.BackColor, System.Drawing.Color)
            Next
            ' items are drawn with their image (when they have one) before the text
            lb.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            lb.ItemHeight = Math.Max(18, Me.Font.Height + 2)
            AddHandler lb.DrawItem, AddressOf DrawChoiceItem
            Dim sz As System.Drawing.Size = ContextChoiceSize
            If sz.Width < 50 Then sz.Width = 200
            If sz.Height < 40 Then sz.Height = 200
            lb.Size = sz
            AddHandler lb.DoubleClick, Sub(s, a) CommitContextChoice()
            AddHandler lb.SelectedIndexChanged, Sub(s, a)
                                                    Dim item As ContextChoiceItem = TryCast(lb.SelectedItem, ContextChoiceItem)
                                                    If item IsNot Nothing Then RaiseEvent ContextChoiceItemSelected(_controller, New ContextChoiceItemSelectedEventArgs(item))
                                                End Sub
            _ccList = lb
            If lb.Items.Count > 0 Then lb.SelectedIndex = 0
            Dim host As System.Windows.Forms.Control = Me.FindForm()
            If host Is Nothing Then host = Me.Parent
            If host Is Nothing Then Return
            Try
                Dim p As System.Drawing.Point = Me.GetPositionFromCharIndex(Math.Max(0, Math.Min(_ccStart, Math.Max(0, Me.TextLength - 1))))
                If _ccStart >= Me.TextLength AndAlso Me.TextLength > 0 Then p.X += CharWidth()
                p.Y += Me.Font.Height + 2
                Dim sp As System.Drawing.Point = host.PointToClient(Me.PointToScreen(p))
                If sp.X + lb.Width > host.ClientSize.Width Then sp.X = Math.Max(0, host.ClientSize.Width - lb.Width)
                If sp.Y + lb.Height > host.ClientSize.Height Then sp.Y = Math.Max(0, sp.Y - lb.Height - Me.Font.Height - 4)
                lb.Location = sp
            Catch
            End Try
            ' The list is a ListBox added to the host form's own controls, so it is clipped to
            ' that form. Syncfusion shows its context-choice list in a separate popup window
            ' instead.
            host.Controls.Add(lb)
            lb.BringToFront()
        End Sub

        Private Sub DrawChoiceItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
            Dim lb As System.Windows.Forms.ListBox = DirectCast(sender, System.Windows.Forms.ListBox)
            e.DrawBackground()
            If e.Index < 0 OrElse e.Index >= lb.Items.Count Then Return
            Dim it As ContextChoiceItem = TryCast(lb.Items(e.Index), ContextChoiceItem)
            Dim x As Integer = e.Bounds.X + 2
            Dim img As System.Drawing.Image = If(it Is Nothing, Nothing, TryCast(it.Image, System.Drawing.Image))
            If img IsNot Nothing Then
                Dim h As Integer = Math.Min(16, e.Bounds.Height - 2)
                e.Graphics.DrawImage(img, x, e.Bounds.Y + (e.Bounds.Height - h) \ 2, h, h)
            End If
            x += 20
            Dim fore As System.Drawing.Color = If((e.State And System.Windows.Forms.DrawItemState.Selected) <> 0, System.Drawing.SystemColors.HighlightText, lb.ForeColor)
            System.Windows.Forms.TextRenderer.DrawText(e.Graphics, lb.Items(e.Index).ToString(), lb.Font, New System.Drawing.Point(x, e.Bounds.Y + 1), fore)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            MyBase.OnLostFocus(e)
            If _ccList IsNot Nothing AndAlso IsHandleCreated Then
                BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub()
                                                                       If _ccList IsNot Nothing AndAlso Not _ccList.Focused AndAlso Not Me.Focused Then CloseContextChoice()
                                                                   End Sub))
            End If
        End Sub

        ''' <summary>The word typed since the list opened; the first item starting with it is selected.</summary>
        Private Sub UpdateContextChoice()
            If _ccList Is Nothing Then Return
            Dim o As Integer = CaretOffset()
            If o < _ccStart Then
                CloseContextChoice()
                Return
            End If
            RaiseEvent ContextChoiceUpdate(_controller)
            If _ccList Is Nothing Then Return
            Dim typed As String = Me.Text.Substring(_ccStart, Math.Min(o, Me.TextLength) - _ccStart)
            For i As Integer = 0 To _ccList.Items.Count - 1
                If _ccList.Items(i).ToString().StartsWith(typed, StringComparison.OrdinalIgnoreCase) Then
                    _ccList.SelectedIndex = i
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>Puts the chosen item into the text in place of the word typed since the list opened.</summary>
        Private Sub CommitContextChoice()
            If _ccList Is Nothing Then Return
            Dim item As ContextChoiceItem = TryCast(_ccList.SelectedItem, ContextChoiceItem)
            Dim start As Integer = _ccStart
            CloseContextChoice()
            If item Is Nothing Then Return
            Dim before As String = Me.Text
            Dim args As New ContextChoiceTextInsertEventArgs(item.Text)
            RaiseEvent ContextChoiceSelectedTextInsert(_controller, args)
            Dim o As Integer = CaretOffset()
            If Me.Text = before AndAlso start >= 0 AndAlso start <= o Then
                ReplaceRange(start, o, args.InsertText)
            Else
                ReplaceRange(Me.SelectionStart, Me.SelectionStart + Me.SelectionLength, args.InsertText)
            End If
            Me.Focus()
        End Sub

        Public Sub CloseContextChoice()
            Dim lb As System.Windows.Forms.ListBox = _ccList
            _ccList = Nothing
            _ccStart = -1
            If lb IsNot Nothing Then
                If lb.Parent IsNot Nothing Then lb.Parent.Controls.Remove(lb)
                lb.Dispose()
            End If
        End Sub
#End Region

#Region "Find, replace, go to"
        ''' <summary>Finds the search text after the caret (wrapping round) and selects it.</summary>
        Public Sub FindNext()
            Dim what As String = _find.SearchText
            If String.IsNullOrEmpty(what) Then
                ShowFindDialog()
                Return
            End If
            FindText(what, _find.MatchCase, True)
        End Sub

        Friend Function FindText(ByVal what As String, ByVal matchCase As Boolean, ByVal wrap As Boolean) As Boolean
            Dim t As String = Me.Text
            Dim cmp As StringComparison = If(matchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim from As Integer = Me.SelectionStart + Me.SelectionLength
            Dim i As Integer = If(from <= t.Length, t.IndexOf(what, from, cmp), -1)
            If i < 0 AndAlso wrap Then i = t.IndexOf(what, 0, cmp)
            If i < 0 Then Return False
            SelectOffsets(i, i + what.Length)
            MyBase.ScrollToCaret()
            Return True
        End Function

        Friend Function ReplaceNext(ByVal what As String, ByVal withText As String, ByVal matchCase As Boolean) As Boolean
            Dim cmp As StringComparison = If(matchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            If Me.SelectionLength > 0 AndAlso String.Equals(Me.SelectedText, what, cmp) Then
                ReplaceRange(Me.SelectionStart, Me.SelectionStart + Me.SelectionLength, withText)
            End If
            Return FindText(what, matchCase, True)
        End Function

        Friend Function ReplaceAll(ByVal what As String, ByVal withText As String, ByVal matchCase As Boolean) As Integer
            If String.IsNullOrEmpty(what) OrElse Me.ReadOnly Then Return 0
            Dim t As String = Me.Text
            Dim cmp As StringComparison = If(matchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim sb As New System.Text.StringBuilder()
            Dim n As Integer = 0
            Dim pos As Integer = 0
            Do
                Dim i As Integer = t.IndexOf(what, pos, cmp)
                If i < 0 Then Exit Do
                sb.Append(t, pos, i - pos).Append(withText)
                pos = i + what.Length
                n += 1
            Loop
            If n = 0 Then Return 0
            sb.Append(t.Substring(pos))
            ReplaceRange(0, t.Length, sb.ToString())
            Return n
        End Function

        Public Sub ShowFindDialog()
            ShowFindReplace(False)
        End Sub

        Public Sub ShowReplaceDialog()
            ShowFindReplace(True)
        End Sub

        Private Sub ShowFindReplace(ByVal replace As Boolean)
            If _findForm IsNot Nothing AndAlso Not _findForm.IsDisposed Then _findForm.Close()
            Dim f As New System.Windows.Forms.Form()
            f.Text = If(replace, "Replace", "Find")
            f.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            f.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            f.ShowInTaskbar = False
            f.ClientSize = New System.Drawing.Size(380, If(replace, 120, 90))
            Dim lf As New System.Windows.Forms.Label() With {.Text = "Find what:", .Location = New System.Drawing.Point(8, 12), .AutoSize = True}
            Dim tf As New System.Windows.Forms.TextBox() With {.Location = New System.Drawing.Point(90, 8), .Width = 180, .Name = "findwhat"}
            Dim lr As New System.Windows.Forms.Label() With {.Text = "Replace with:", .Location = New System.Drawing.Point(8, 42), .AutoSize = True, .Visible = replace}
            Dim tr As New System.Windows.Forms.TextBox() With {.Location = New System.Drawing.Point(90, 38), .Width = 180, .Visible = replace, .Name = "replacewith"}
            Dim mc As New System.Windows.Forms.CheckBox() With {.Text = "Match case", .Location = New System.Drawing.Point(8, If(replace, 72, 42)), .AutoSize = True}
            Dim bn As New System.Windows.Forms.Button() With {.Text = "Find Next", .Location = New System.Drawing.Point(285, 6), .Width = 85}
            Dim br As New System.Windows.Forms.Button() With {.Text = "Replace", .Location = New System.Drawing.Point(285, 34), .Width = 85, .Visible = replace}
            Dim ba As New System.Windows.Forms.Button() With {.Text = "Replace All", .Location = New System.Drawing.Point(285, 62), .Width = 85, .Visible = replace}
            Dim bc As New System.Windows.Forms.Button() With {.Text = "Close", .Location = New System.Drawing.Point(285, If(replace, 90, 34)), .Width = 85}
            Dim st As New System.Windows.Forms.Label() With {.Location = New System.Drawing.Point(8, If(replace, 98, 66)), .AutoSize = True}
            tf.Text = If(Me.SelectionLength > 0 AndAlso Not Me.SelectedText.Contains(vbLf), Me.SelectedText, _find.SearchText)
            mc.Checked = _find.MatchCase
            AddHandler bn.Click, Sub(s, a)
                                     _find.SearchText = tf.Text
                                     _find.MatchCase = mc.Checked
                                     st.Text = If(FindText(tf.Text, mc.Checked, True), "", "Not found")
                                 End Sub
            AddHandler br.Click, Sub(s, a)
                                     _find.SearchText = tf.Text
                                     _find.MatchCase = mc.Checked
                                     st.Text = If(ReplaceNext(tf.Text, tr.Text, mc.Checked), "", "Not found")
                                 End Sub
            AddHandler ba.Click, Sub(s, a)
                                     _find.SearchText = tf.Text
                                     _find.MatchCase = mc.Checked
                                     st.Text = ReplaceAll(tf.Text, tr.Text, mc.Checked).ToString() & " replaced"
                                 End Sub
            AddHandler bc.Click, Sub(s, a) f.Close()
            f.Controls.AddRange(New System.Windows.Forms.Control() {lf, tf, lr, tr, mc, bn, br, ba, bc, st})
            f.AcceptButton = bn
            f.CancelButton = bc
            _findForm = f
            Dim owner As System.Windows.Forms.Form = Me.FindForm()
            If owner IsNot Nothing Then
                If owner.MdiParent IsNot Nothing Then owner = owner.MdiParent
                f.Show(owner)
            Else
                f.Show()
            End If
        End Sub

        Public Sub ShowGoToDialog()
            Using f As New System.Windows.Forms.Form()
                Dim count As Integer = LineCount
                f.Text = "Go To Line"
                f.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
                f.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
                f.MinimizeBox = False
                f.MaximizeBox = False
                f.ShowInTaskbar = False
                f.ClientSize = New System.Drawing.Size(260, 80)
                Dim l As New System.Windows.Forms.Label() With {.Text = "Line number (1 - " & count & "):", .Location = New System.Drawing.Point(8, 10), .AutoSize = True}
                Dim n As New System.Windows.Forms.NumericUpDown() With {.Minimum = 1, .Maximum = Math.Max(1, count), .Value = Math.Min(Math.Max(1, CInt(CurrentLine)), Math.Max(1, count)), .Location = New System.Drawing.Point(8, 30), .Width = 240}
                Dim ok As New System.Windows.Forms.Button() With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Location = New System.Drawing.Point(92, 52)}
                Dim cancel As New System.Windows.Forms.Button() With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Location = New System.Drawing.Point(173, 52)}
                f.Controls.AddRange(New System.Windows.Forms.Control() {l, n, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel
                If f.ShowDialog(Me.FindForm()) = System.Windows.Forms.DialogResult.OK Then
                    SetCaret(OffsetOf(CInt(n.Value), 1))
                    Me.Focus()
                End If
            End Using
        End Sub

        ''' <summary>Lists the language's formats with their font and colour; a colour can be changed.</summary>
        Public Sub ShowFormatsCustomizationDialog()
            Using f As New System.Windows.Forms.Form()
                f.Text = "Formats"
                f.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
                f.ClientSize = New System.Drawing.Size(320, 260)
                f.ShowInTaskbar = False
                Dim lb As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
                For i As Integer = 0 To _language.Count - 1
                    lb.Items.Add(_language(i).Name)
                Next
                Dim pnl As New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34}
                Dim bcol As New System.Windows.Forms.Button() With {.Text = "Colour...", .Location = New System.Drawing.Point(8, 5)}
                Dim bok As New System.Windows.Forms.Button() With {.Text = "Close", .DialogResult = System.Windows.Forms.DialogResult.OK, .Location = New System.Drawing.Point(230, 5)}
                AddHandler bcol.Click, Sub(s, a)
                                           If lb.SelectedIndex < 0 Then Return
                                           Dim fmt As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat = _language(lb.SelectedIndex)
                                           Using cd As New System.Windows.Forms.ColorDialog()
                                               cd.Color = fmt.FontColor
                                               If cd.ShowDialog(f) = System.Windows.Forms.DialogResult.OK Then fmt.FontColor = cd.Color
                                           End Using
                                       End Sub
                pnl.Controls.AddRange(New System.Windows.Forms.Control() {bcol, bok})
                f.Controls.Add(lb)
                f.Controls.Add(pnl)
                f.AcceptButton = bok
                f.ShowDialog(Me.FindForm())
            End Using
        End Sub
#End Region

#Region "Language"
        Private Shared Function NewLanguage(ByVal lang As Syncfusion.Windows.Forms.Edit.Enums.KnownLanguages) As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage
            Return New Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLanguage(lang.ToString(), New String() {"Text", "KeyWord", "Number", "Comment", "String", "Operator"})
        End Function

        ''' <summary>Starts the editor on a fresh configuration of a known language.</summary>
        Public Sub ApplyConfiguration(ByVal language As Syncfusion.Windows.Forms.Edit.Enums.KnownLanguages)
            ' Only a name and six empty formats are set up, with no lexems, so nothing is
            ' coloured. Syncfusion instead loads the language's built-in highlighting rules.
            ' Lexems take part here only when code adds them to Lexems, and then only to open the
            ' context-choice list.
            _language = NewLanguage(language)
        End Sub
#End Region

#Region "Clipboard, files, printing"
        ''' <summary>Copies the selection, or nothing when nothing is selected.</summary>
        Public Shadows Sub Copy()
            If Me.SelectionLength > 0 Then System.Windows.Forms.Clipboard.SetText(Me.SelectedText)
        End Sub

        Public Shadows Sub Cut()
            If Me.SelectionLength = 0 OrElse Me.ReadOnly Then Return
            System.Windows.Forms.Clipboard.SetText(Me.SelectedText)
            ReplaceRange(Me.SelectionStart, Me.SelectionStart + Me.SelectionLength, "")
        End Sub

        ''' <summary>Pastes clipboard text (as plain text) over the selection.</summary>
        Public Shadows Sub Paste()
            If Me.ReadOnly Then Return
            Dim t As String = System.Windows.Forms.Clipboard.GetText()
            If String.IsNullOrEmpty(t) Then Return
            ReplaceRange(Me.SelectionStart, Me.SelectionStart + Me.SelectionLength, t)
        End Sub

        Public Function GetTextAsRTF() As String
            Return ToRtf(Me.Text)
        End Function

        ''' <summary>The text between two places (selection points or offsets) as RTF.</summary>
        Public Function GetTextAsRTF(ByVal start As Object, ByVal [end] As Object) As String
            Dim a As Integer = PointOffset(start)
            Dim b As Integer = PointOffset([end])
            Dim t As String = Me.Text
            a = Math.Max(0, Math.Min(a, t.Length))
            b = Math.Max(0, Math.Min(b, t.Length))
            Return ToRtf(t.Substring(Math.Min(a, b), Math.Abs(b - a)))
        End Function

        Private Function PointOffset(ByVal p As Object) As Integer
            If TypeOf p Is Syncfusion.Windows.Forms.Edit.Utils.ITextRange_End Then Return DirectCast(p, Syncfusion.Windows.Forms.Edit.Utils.ITextRange_End).Offset
            If TypeOf p Is Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Start Then Return DirectCast(p, Syncfusion.Windows.Forms.Edit.Utils.ITextRange_Start).Offset
            If TypeOf p Is TextPoint Then Return DirectCast(p, TextPoint).Offset
            If TypeOf p Is System.Drawing.Point Then
                Dim pt As System.Drawing.Point = DirectCast(p, System.Drawing.Point)
                Return OffsetOf(pt.Y, pt.X)
            End If
            Return CInt(p)
        End Function

        Private Function ToRtf(ByVal s As String) As String
            Dim sb As New System.Text.StringBuilder()
            sb.Append("{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern ").Append(Me.Font.Name).Append(";}}")
            sb.Append("\f0\fs").Append(CInt(Me.Font.SizeInPoints * 2)).Append(" ")
            Dim i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                Select Case c
                    Case "\"c, "{"c, "}"c
                        sb.Append("\"c).Append(c)
                    Case ControlChars.Cr
                        If i + 1 < s.Length AndAlso s(i + 1) = ControlChars.Lf Then i += 1
                        sb.Append("\par" & vbCrLf)
                    Case ControlChars.Lf
                        sb.Append("\par" & vbCrLf)
                    Case ControlChars.Tab
                        sb.Append("\tab ")
                    Case Else
                        If AscW(c) > 127 Then
                            sb.Append("\u").Append(CShort(AscW(c) And &HFFFF).ToString()).Append("?")
                        Else
                            sb.Append(c)
                        End If
                End Select
                i += 1
            End While
            sb.Append("}")
            Return sb.ToString()
        End Function

        ''' <summary>Loads a text file (plain text, its encoding detected).</summary>
        Public Shadows Sub LoadFile(ByVal path As String)
            Dim t As String = System.IO.File.ReadAllText(path, System.Text.Encoding.Default)
            Me.Text = t
            ResetUndoInfo()
            SetCaret(0)
        End Sub

        ''' <summary>Writes the text to the stream and marks it saved.</summary>
        Public Sub SaveToStream(ByVal stream As System.IO.FileStream)
            Dim bytes() As Byte = System.Text.Encoding.Default.GetBytes(Me.Text)
            stream.SetLength(0)
            stream.Write(bytes, 0, bytes.Length)
            stream.Flush()
            _modified = False
            If FlushUndoRedoOnSave Then ResetUndoInfo()
        End Sub

        ''' <summary>Closes the editor's document: list and dialogs go, the text is left as it is.</summary>
        Public Sub Close()
            CloseContextChoice()
            If _findForm IsNot Nothing AndAlso Not _findForm.IsDisposed Then _findForm.Close()
        End Sub

        Private Function MakePrintDocument() As System.Drawing.Printing.PrintDocument
            Dim doc As New System.Drawing.Printing.PrintDocument()
            Dim lines() As String = AllLines()
            Dim idx As Integer = 0
            AddHandler doc.BeginPrint, Sub(s, a) idx = 0
            AddHandler doc.PrintPage, Sub(s As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                                          Dim y As Single = e.MarginBounds.Top
                                          Dim h As Single = Me.Font.GetHeight(e.Graphics)
                                          While idx < lines.Length AndAlso y + h <= e.MarginBounds.Bottom
                                              e.Graphics.DrawString(lines(idx).Replace(vbTab, New String(" "c, _tabSize)), Me.Font, System.Drawing.Brushes.Black, e.MarginBounds.Left, y)
                                              y += h
                                              idx += 1
                                          End While
                                          e.HasMorePages = idx < lines.Length
                                      End Sub
            Return doc
        End Function

        Public Sub Print()
            Using dlg As New System.Windows.Forms.PrintDialog()
                dlg.Document = MakePrintDocument()
                dlg.UseEXDialog = True
                If dlg.ShowDialog(Me.FindForm()) = System.Windows.Forms.DialogResult.OK Then dlg.Document.Print()
            End Using
        End Sub

        Public Sub PrintPreview()
            Using dlg As New System.Windows.Forms.PrintPreviewDialog()
                dlg.Document = MakePrintDocument()
                dlg.ShowDialog(Me.FindForm())
            End Using
        End Sub
#End Region

#Region "Scrolling and line numbers"
        ''' <summary>The top-left place shown: X = first column, Y = first line (0-based, as scrolled).</summary>
        Public Property ScrollPosition As System.Drawing.Point
            Get
                Try
                    Dim idx As Integer = Me.GetCharIndexFromPosition(New System.Drawing.Point(1, 1))
                    Return New System.Drawing.Point(0, Me.GetLineFromCharIndex(idx))
                Catch
                    Return System.Drawing.Point.Empty
                End Try
            End Get
            Set(ByVal value As System.Drawing.Point)
                If Not IsHandleCreated OrElse Me.TextLength = 0 Then Return
                Try
                    Dim keepStart As Integer = Me.SelectionStart
                    Dim keepLen As Integer = Me.SelectionLength
                    _settingSelection = True
                    MyBase.Select(OffsetOf(value.Y + 1, 1), 0)
                    MyBase.ScrollToCaret()
                    MyBase.Select(keepStart, keepLen)
                    _settingSelection = False
                Catch
                    _settingSelection = False
                End Try
            End Set
        End Property

        Private Sub UpdateGutter()
            If _showLineNumbers Then
                If _gutter Is Nothing Then
                    _gutter = New LineNumberGutter(Me)
                    AttachGutter()
                End If
            ElseIf _gutter IsNot Nothing Then
                _gutter.Detach()
                _gutter.Dispose()
                _gutter = Nothing
            End If
        End Sub

        ''' <summary>The line-number strip sits just left of the editor, in the same container.</summary>
        Private Sub AttachGutter()
            If _gutter Is Nothing OrElse Me.Parent Is Nothing Then Return
            If _gutter.Parent IsNot Me.Parent Then
                _gutter.Detach()
                ' Syncfusion draws line numbers in a margin inside the editor. Here they are a
                ' separate control added to the editor's parent, and Reposition may move a placed
                ' editor right and narrow it to make room.
                Me.Parent.Controls.Add(_gutter)
            End If
            _gutter.Reposition()
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
            MyBase.OnParentChanged(e)
            AttachGutter()
        End Sub

        Protected Overrides Sub OnLocationChanged(ByVal e As System.EventArgs)
            MyBase.OnLocationChanged(e)
            If _gutter IsNot Nothing AndAlso Me.Dock = System.Windows.Forms.DockStyle.None Then _gutter.Reposition()
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
            MyBase.OnSizeChanged(e)
            If _gutter IsNot Nothing AndAlso Me.Dock = System.Windows.Forms.DockStyle.None Then _gutter.Reposition()
        End Sub

        Protected Overrides Sub OnDockChanged(ByVal e As System.EventArgs)
            MyBase.OnDockChanged(e)
            If _gutter IsNot Nothing Then _gutter.Reposition()
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
            MyBase.OnVisibleChanged(e)
            If _gutter IsNot Nothing Then _gutter.Visible = Me.Visible
        End Sub

        Protected Overrides Sub OnVScroll(ByVal e As System.EventArgs)
            MyBase.OnVScroll(e)
            If _gutter IsNot Nothing Then _gutter.Invalidate()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
            MyBase.OnFontChanged(e)
            ApplyTabs()
            If _gutter IsNot Nothing Then _gutter.Reposition()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                CloseContextChoice()
                If _gutter IsNot Nothing Then
                    _gutter.Detach()
                    _gutter.Dispose()
                    _gutter = Nothing
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The strip that shows line numbers beside the editor.</summary>
        Private Class LineNumberGutter
            Inherits System.Windows.Forms.Control

            Private ReadOnly _ed As EditControl

            Friend Sub New(ByVal ed As EditControl)
                _ed = ed
                Me.DoubleBuffered = True
                Me.TabStop = False
            End Sub

            Private _shifted As Integer

            ''' <summary>
            ''' Beside a filling editor the strip docks left of it; beside a placed editor it goes into
            ''' the room on its left, or the editor is moved right to make that room.
            ''' </summary>
            Friend Sub Reposition()
                Dim w As Integer = System.Windows.Forms.TextRenderer.MeasureText("00000", If(_ed.LineNumbersFont, _ed.Font)).Width
                If Me.Parent Is Nothing Then Return
                If _ed.Dock = System.Windows.Forms.DockStyle.Fill Then
                    Me.Dock = System.Windows.Forms.DockStyle.Left
                    Me.Width = w
                    Dim i As Integer = Me.Parent.Controls.GetChildIndex(_ed)
                    If Me.Parent.Controls.GetChildIndex(Me) <= i Then Me.Parent.Controls.SetChildIndex(Me, i + 1)
                ElseIf _ed.Dock = System.Windows.Forms.DockStyle.None Then
                    Me.Dock = System.Windows.Forms.DockStyle.None
                    If _shifted = 0 AndAlso _ed.Left < w + 1 Then
                        _shifted = w
                        _ed.SetBounds(_ed.Left + w, _ed.Top, Math.Max(20, _ed.Width - w), _ed.Height)
                    End If
                    Me.Bounds = New System.Drawing.Rectangle(_ed.Left - w, _ed.Top, w, _ed.Height)
                    Me.BringToFront()
                Else
                    Me.Dock = System.Windows.Forms.DockStyle.None
                    Me.Bounds = New System.Drawing.Rectangle(_ed.Left, _ed.Top, w, _ed.Height)
                    Me.BringToFront()
                End If
                Me.Visible = _ed.Visible
                Invalidate()
            End Sub

            ''' <summary>Gives back the room taken from a placed editor.</summary>
            Friend Sub Detach()
                If _shifted <> 0 Then
                    _ed.SetBounds(_ed.Left - _shifted, _ed.Top, _ed.Width + _shifted, _ed.Height)
                    _shifted = 0
                End If
                If Me.Parent IsNot Nothing Then Me.Parent.Controls.Remove(Me)
            End Sub

            Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
                e.Graphics.Clear(System.Drawing.SystemColors.Control)
                Dim fnt As System.Drawing.Font = If(_ed.LineNumbersFont, _ed.Font)
                _ed.EnsureLineTable()
                Dim starts As System.Collections.Generic.List(Of Integer) = _ed._cStarts
                Using br As New System.Drawing.SolidBrush(_ed.LineNumbersColor)
                    For i As Integer = 0 To starts.Count - 1
                        Dim p As System.Drawing.Point
                        Try
                            p = _ed.GetPositionFromCharIndex(Math.Min(starts(i), Math.Max(0, _ed.TextLength - 1)))
                        Catch
                            Continue For
                        End Try
                        If starts(i) >= _ed.TextLength AndAlso i > 0 Then p.Y += _ed.Font.Height
                        If p.Y > Me.Height Then Exit For
                        If p.Y < -_ed.Font.Height Then Continue For
                        e.Graphics.DrawString((i + 1).ToString(), fnt, br, 2, p.Y)
                    Next
                End Using
            End Sub
        End Class
#End Region

    End Class

End Namespace
