' Stand-in for Xceed Grid for WinForms (with its Editors and UI parts), which can't be had here.
' Enumerations, attributes, event arguments and delegates that the program names.

Namespace Xceed.Grid

    Public Enum AutoHeightMode
        None = 0
        AdjustToHeightOfEditedCell
        AllContent
        CurrentRowAndEditor
        FullText
        Limited
    End Enum

    Public Enum CellEditorDisplayConditions
        None = 0
        MouseOverCell = 1
        RowIsBeingEdited = 2
        CellIsCurrent = 4
        RowIsCurrent = 8
        Always = 16
    End Enum

    Public Enum CreateControlMode
        ClonedInstance = 0
        [Shared] = 1
    End Enum

    Public Enum GridScrollBars
        None = 0
        Horizontal = 1
        Vertical = 2
        Both = 3
    End Enum

    Public Enum HorizontalAlignment
        Left = 0
        Center
        Right
        [Default]
        Near
        Far
    End Enum

    Public Enum VerticalAlignment
        [Default] = 0
        Top
        Center
        Bottom
    End Enum

    Public Enum ImageArea
        Left = 0
        Right
    End Enum

    Public Enum ImageStyle
        AutoDetect = 0
    End Enum

    Public Enum ScrollDirection
        Top = 0
        Bottom
        Left
        Right
    End Enum

    Public Enum ShowFixedColumnSplitter
        Always = 0
        Never
        WhenFixedColumnsExist
    End Enum

    Public Enum SortDirection
        None = 0
        Ascending
        Descending
    End Enum

    Public Enum StatFunction
        None = 0
        Sum
        Avg
        Min
        Max
        Count
    End Enum

    <AttributeUsage(AttributeTargets.All)>
    Public Class ApplyToDesignerAttribute
        Inherits System.Attribute
        Private ReadOnly m_apply As Boolean
        Public Sub New(ByVal apply As Boolean)
            m_apply = apply
        End Sub
    End Class

    Public Class AddingDataRowEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_row As DataRow
        Public Sub New(ByVal row As DataRow)
            m_row = row
        End Sub
        Public ReadOnly Property DataRow As DataRow
            Get
                Return m_row
            End Get
        End Property
    End Class

    Public Class EditLeftEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_commit As Boolean
        Public Sub New(ByVal commit As Boolean)
            m_commit = commit
        End Sub
    End Class

    Public Class EnteringEditEventArgs
        Inherits System.EventArgs
    End Class

    Public Class LeavingEditEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_newValue As Object
        Public Sub New(ByVal newValue As Object)
            m_newValue = newValue
        End Sub
        Public ReadOnly Property NewValue As Object
            Get
                Return m_newValue
            End Get
        End Property
    End Class

    Public Delegate Sub LeavingEditEventHandler(ByVal sender As Object, ByVal e As LeavingEditEventArgs)

    Public Class RowValidationErrorEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_error As Exception
        Public Sub New(ByVal err As Exception)
            m_error = err
        End Sub
        Public Property CancelEdit As Boolean
    End Class

    Public Class GroupAddedEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_group As Group
        Public Sub New(ByVal group As Group)
            m_group = group
        End Sub
        Public ReadOnly Property Group As Group
            Get
                Return m_group
            End Get
        End Property
    End Class

    Public Class GridPaintEventArgs
        Inherits System.EventArgs
        Private ReadOnly m_graphics As System.Drawing.Graphics
        Public Sub New(ByVal g As System.Drawing.Graphics)
            m_graphics = g
        End Sub
        Public ReadOnly Property Graphics As System.Drawing.Graphics
            Get
                Return m_graphics
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Has no members in this stub, unlike the library's class, which describes what lies under a
    ''' point of the grid.
    ''' </summary>
    Public Class GridHitTestInfo
    End Class

    Public NotInheritable Class Licenser
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Any string is kept and nothing checks it in this stub, unlike the library, which
        ''' validates the key it is given.
        ''' </summary>
        Public Shared Property LicenseKey As String
    End Class

End Namespace

Namespace Xceed.UI

    Public Enum GradientMode
        Horizontal = 0
        Vertical
    End Enum

    Public Enum ImageStyle
        AutoDetect = 0
    End Enum

    Public Enum UIStyle
        System = 0
        WindowsClassic
        WindowsXP
    End Enum

End Namespace

Namespace Xceed.Editors

    Public Enum EnhancedBorderStyle
        [Default] = 0
        None
    End Enum

    Public Enum ImagePosition
        Left = 0
        Right
    End Enum

    Public Enum SearchMode
        None = 0
        Incremental
        StartsWith
        MatchStartsWith
    End Enum

    Public Class QueryImageEventArgs
        Inherits System.EventArgs
        Public Property Image As System.Drawing.Image
    End Class

End Namespace
