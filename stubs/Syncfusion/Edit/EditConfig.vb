' Stand-in for Syncfusion's Edit control (language configuration, interfaces, enums, utils), which can't be had here.

Namespace Syncfusion.Windows.Forms.Edit

    Public Enum ScrollMode
        [Default] = 0
        Immediate = 1
    End Enum

End Namespace

Namespace Syncfusion.Windows.Forms.Edit.Enums

    Public Enum AutoIndentMode
        None = 0
        Block = 1
    End Enum

    Public Enum FormatType
        Custom = 0
        Keyword = 1
        Comment = 2
    End Enum

    Public Enum KnownLanguages
        ''' <summary>
        ''' Only SQL and XML are listed here, while the Syncfusion enum also names other languages,
        ''' such as C# and VB.NET.
        ''' </summary>
        SQL = 0
        XML = 1
    End Enum

    Public Enum SelectionModes
        Normal = 0
        Block = 1
    End Enum

End Namespace

Namespace Syncfusion.Windows.Forms.Edit.Interfaces

    ''' <summary>A language: formats can be added to it by name.</summary>
    Public Interface IConfigLanguage
        Function Add(ByVal name As String) As ISnippetFormat
    End Interface

    ''' <summary>A lexem (token rule) of a language, with its sub-lexems.</summary>
    Public Interface IConfigLexem
        ReadOnly Property BeginBlock As String
        ReadOnly Property IsBeginRegex As Boolean
        Function IsEqualToBegin(ByVal text As String) As Boolean
        ReadOnly Property SubLexems As IConfigLexem_SubLexems
    End Interface

    Public Interface IConfigLexem_SubLexems
        Inherits System.Collections.Generic.IEnumerable(Of IConfigLexem)
        Sub Add(ByVal lexem As Syncfusion.Windows.Forms.Edit.Implementation.Config.ConfigLexem)
    End Interface

    ''' <summary>The context-choice (completion) list of an editor.</summary>
    Public Interface IContextChoiceController
        Sub AddImage(ByVal name As String, ByVal image As System.Drawing.Image)
        Function Images(ByVal name As String) As Object
        ReadOnly Property Items As IContextChoiceController_Items
        ReadOnly Property LexemBeforeDropper As Object
    End Interface

    Public Interface IContextChoiceController_Items
        Inherits System.Collections.Generic.IEnumerable(Of IContextChoiceItem)
        Sub Add(ByVal text As String)
        Sub Add(ByVal text As String, ByVal image As Object)
        Sub Clear()
        ReadOnly Property Count As Integer
    End Interface

    Public Interface IContextChoiceItem
        Property BackColor As Object
        ReadOnly Property Text As String
    End Interface

    Public Interface IFormatManager
        Default ReadOnly Property Item(ByVal name As String) As ISnippetFormat
    End Interface

    ''' <summary>A token of the text.</summary>
    Public Interface ILexem
    End Interface

    Public Interface ISnippetFormat
        Property Font As System.Drawing.Font
        Property FontColor As System.Drawing.Color
    End Interface

End Namespace

Namespace Syncfusion.Windows.Forms.Edit.Implementation.Formatting

    ''' <summary>A named text format (font and colour) of a language.</summary>
    Public Class Format
        Implements Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat

        Private _font As System.Drawing.Font
        Private _color As System.Drawing.Color = System.Drawing.Color.Black
        Friend Name As String

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Property Font As System.Drawing.Font Implements Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat.Font
            Get
                Return _font
            End Get
            Set(ByVal value As System.Drawing.Font)
                _font = value
            End Set
        End Property

        Private Property FontColor As System.Drawing.Color Implements Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat.FontColor
            Get
                Return _color
            End Get
            Set(ByVal value As System.Drawing.Color)
                _color = value
            End Set
        End Property
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Edit.Implementation.Config

    ''' <summary>The configuration of an editor's languages (the designer gives each editor one).</summary>
    Public Class Config
    End Class

    ''' <summary>A lexem (token rule): begin and end text, format, sub-lexems.</summary>
    Public Class ConfigLexem
        Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem

        Private ReadOnly _sub As New ConfigLexem_SubLexems()

        Public Sub New()
        End Sub

        Public Sub New(ByVal beginBlock As String, ByVal endBlock As String, ByVal type As Syncfusion.Windows.Forms.Edit.Enums.FormatType, ByVal isComplex As Boolean)
            Me.BeginBlock = beginBlock
            Me.EndBlock = endBlock
            Me.Type = type
            Me.IsComplex = isComplex
        End Sub

        Public Property AllowTriggers As Boolean
        Public Property BeginBlock As String = ""
        Public Property CollapseName As String
        Public Property DropContextChoiceList As Boolean
        Public Property EndBlock As String = ""
        Public Property FormatName As String
        Public Property IsBeginRegex As Boolean
        Public Property IsCollapsable As Boolean
        Public Property IsComplex As Boolean
        Public Property OnlyLocalSublexems As Boolean
        Public Property ParentConfig As Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem
        Public Property Type As Syncfusion.Windows.Forms.Edit.Enums.FormatType

        Public ReadOnly Property SubLexems As ConfigLexem_SubLexems
            Get
                Return _sub
            End Get
        End Property

        Private ReadOnly Property IBeginBlock As String Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem.BeginBlock
            Get
                Return BeginBlock
            End Get
        End Property

        Private ReadOnly Property IIsBeginRegex As Boolean Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem.IsBeginRegex
            Get
                Return IsBeginRegex
            End Get
        End Property

        Private ReadOnly Property ISubLexems As Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem_SubLexems Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem.SubLexems
            Get
                Return _sub
            End Get
        End Property

        Private Function IsEqualToBegin(ByVal text As String) As Boolean Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem.IsEqualToBegin
            Return Lexem_Matches(BeginBlock, IsBeginRegex, text)
        End Function

        ''' <summary>True when text is the begin of a lexem (a regular expression, matched whole, or plain text).</summary>
        Friend Shared Function Lexem_Matches(ByVal begin As String, ByVal isRegex As Boolean, ByVal text As String) As Boolean
            If begin Is Nothing OrElse text Is Nothing Then Return False
            If isRegex Then
                Try
                    Return System.Text.RegularExpressions.Regex.IsMatch(text, "^(?:" & begin & ")$")
                Catch
                    Return False
                End Try
            End If
            Return String.Equals(begin, text, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class ConfigLexem_SubLexems
        Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem_SubLexems

        Private ReadOnly _list As System.Collections.IList

        Friend Sub New()
            _list = New System.Collections.ArrayList()
        End Sub

        Friend Sub New(ByVal list As System.Collections.IList)
            _list = list
        End Sub

        Public Sub Add(ByVal lexem As ConfigLexem) Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem_SubLexems.Add
            _list.Add(lexem)
        End Sub

        Private Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem) Implements System.Collections.Generic.IEnumerable(Of Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem).GetEnumerator
            Return _list.OfType(Of Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem)().ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return _list.Cast(Of Object)().ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>An editor's language: its named formats and its lexems (the editor's Language).</summary>
    Public Class ConfigLanguage
        Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLanguage, Syncfusion.Windows.Forms.Edit.Interfaces.IFormatManager, Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem

        Private ReadOnly _formats As New System.Collections.Generic.List(Of Syncfusion.Windows.Forms.Edit.Implementation.Formatting.Format)
        Private ReadOnly _lexems As New System.Collections.ArrayList()
        Friend ReadOnly Name As String

        Friend Sub New(ByVal name As String, ByVal formatNames As String())
            Me.Name = name
            For Each f As String In formatNames
                Add(f)
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Syncfusion.Windows.Forms.Edit.Implementation.Formatting.Format
            Get
                Return _formats(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _formats.Count
            End Get
        End Property

        ''' <summary>The language's lexems (the code adds to and walks this list).</summary>
        Public ReadOnly Property Lexems As System.Collections.ArrayList
            Get
                Return _lexems
            End Get
        End Property

        ''' <summary>Drops what was worked out from the lexems; nothing is cached here.</summary>
        Public Sub ResetCaches()
        End Sub

        ''' <summary>The format of that name, made when missing.</summary>
        Public Function Add(ByVal name As String) As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLanguage.Add
            Dim f As Syncfusion.Windows.Forms.Edit.Implementation.Formatting.Format = _formats.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
            If f Is Nothing Then
                f = New Syncfusion.Windows.Forms.Edit.Implementation.Formatting.Format(name)
                _formats.Add(f)
            End If
            Return f
        End Function

        ''' <summary>A format based on another one (its font and colour copied), made when missing.</summary>
        Public Function Add(ByVal name As String, ByVal basedOn As Object) As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat
            Dim f As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat = Add(name)
            Dim b As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat = TryCast(basedOn, Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat)
            If b IsNot Nothing AndAlso b IsNot f Then
                f.Font = b.Font
                f.FontColor = b.FontColor
            End If
            Return f
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat
            Get
                Return Add(name)
            End Get
        End Property

        Private ReadOnly Property FormatItem(ByVal name As String) As Syncfusion.Windows.Forms.Edit.Interfaces.ISnippetFormat Implements Syncfusion.Windows.Forms.Edit.Interfaces.IFormatManager.Item
            Get
                Return Add(name)
            End Get
        End Property

        Private ReadOnly Property IBeginBlock As String Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem.BeginBlock
            Get
                Return ""
            End Get
        End Property

        Private ReadOnly Property IIsBeginRegex As Boolean Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem.IsBeginRegex
            Get
                Return False
            End Get
        End Property

        Private ReadOnly Property ISubLexems As Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem_SubLexems Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem.SubLexems
            Get
                Return New ConfigLexem_SubLexems(_lexems)
            End Get
        End Property

        Private Function IsEqualToBegin(ByVal text As String) As Boolean Implements Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem.IsEqualToBegin
            Return False
        End Function

        ''' <summary>Lexems of this language (at any depth) that drop the context-choice list, keyed by their begin text.</summary>
        Friend Function DropperFor(ByVal text As String) As ConfigLexem
            Return FindDropper(New ConfigLexem_SubLexems(_lexems), text, 0)
        End Function

        Private Shared Function FindDropper(ByVal list As System.Collections.Generic.IEnumerable(Of Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem), ByVal text As String, ByVal depth As Integer) As ConfigLexem
            If depth > 8 Then Return Nothing
            For Each l As Syncfusion.Windows.Forms.Edit.Interfaces.IConfigLexem In list
                Dim c As ConfigLexem = TryCast(l, ConfigLexem)
                If c Is Nothing Then Continue For
                If c.DropContextChoiceList AndAlso ConfigLexem.Lexem_Matches(c.BeginBlock, c.IsBeginRegex, text) Then Return c
                Dim found As ConfigLexem = FindDropper(c.SubLexems, text, depth + 1)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Edit.Utils

    ''' <summary>A guide line drawn at a column.</summary>
    Public Class ColumnGuideItem
        Friend ReadOnly Column As Integer
        Friend ReadOnly Color As System.Drawing.Color

        Public Sub New(ByVal column As Integer, ByVal color As System.Drawing.Color)
            Me.Column = column
            Me.Color = color
        End Sub
    End Class

    ''' <summary>A position in the text (line and column, 1-based).</summary>
    Public Class CoordinatePoint
        Friend Line As Integer
        Friend Column As Integer
    End Class

    ''' <summary>A range of text: its top and bottom, and its start and end as selected.</summary>
    Public Interface ITextRange
        ReadOnly Property Bottom As ITextRange_Bottom
        ReadOnly Property [End] As ITextRange_Start
        ReadOnly Property Start As ITextRange_End
        ReadOnly Property Top As ITextRange_Top
    End Interface

    Public Interface ITextRange_Bottom
        ReadOnly Property VirtualColumn As Integer
        ReadOnly Property VirtualLine As Integer
    End Interface

    Public Interface ITextRange_Top
        ReadOnly Property VirtualColumn As Integer
        ReadOnly Property VirtualLine As Integer
    End Interface

    ''' <summary>The start point of a range (what ITextRange.Start gives). Points compare by their place in the text.</summary>
    Public NotInheritable Class ITextRange_End
        Friend ReadOnly Offset As Integer
        Private ReadOnly _line As Integer
        Private ReadOnly _col As Integer

        Friend Sub New(ByVal offset As Integer, ByVal line As Integer, ByVal col As Integer)
            Me.Offset = offset
            _line = line
            _col = col
        End Sub

        Public ReadOnly Property VirtualColumn As Integer
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property VirtualLine As Integer
            Get
                Return _line
            End Get
        End Property

        Public Shared Operator <(ByVal a As ITextRange_End, ByVal b As ITextRange_Start) As Boolean
            Return a.Offset < b.Offset
        End Operator

        Public Shared Operator >(ByVal a As ITextRange_End, ByVal b As ITextRange_Start) As Boolean
            Return a.Offset > b.Offset
        End Operator
    End Class

    ''' <summary>The end point of a range (what ITextRange.End gives).</summary>
    Public NotInheritable Class ITextRange_Start
        Friend ReadOnly Offset As Integer
        Private ReadOnly _line As Integer
        Private ReadOnly _col As Integer

        Friend Sub New(ByVal offset As Integer, ByVal line As Integer, ByVal col As Integer)
            Me.Offset = offset
            _line = line
            _col = col
        End Sub

        Public ReadOnly Property VirtualColumn As Integer
            Get
                Return _col
            End Get
        End Property

        Public ReadOnly Property VirtualLine As Integer
            Get
                Return _line
            End Get
        End Property

        Public Shared Operator <(ByVal a As ITextRange_Start, ByVal b As ITextRange_End) As Boolean
            Return a.Offset < b.Offset
        End Operator

        Public Shared Operator >(ByVal a As ITextRange_Start, ByVal b As ITextRange_End) As Boolean
            Return a.Offset > b.Offset
        End Operator
    End Class

End Namespace
