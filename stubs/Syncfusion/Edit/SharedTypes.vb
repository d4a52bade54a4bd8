' Stand-in for Syncfusion's shared WinForms parts (Syncfusion.Drawing, Syncfusion.Windows.Forms, Tools), which can't be had here.

Namespace Syncfusion.Drawing

    ''' <summary>A brush description: here one solid colour.</summary>
    Public Class BrushInfo
        Private ReadOnly _color As System.Drawing.Color

        Public Sub New(ByVal color As System.Drawing.Color)
            _color = color
        End Sub

        ''' <summary>The colour the brush paints with (used by the editor to paint its background).</summary>
        Friend ReadOnly Property BackColor As System.Drawing.Color
            Get
                Return _color
            End Get
        End Property
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms

    Public Enum Office2007Theme
        Blue = 0
    End Enum

    Public Enum Office2010Theme
        Blue = 0
    End Enum

End Namespace

Namespace Syncfusion.Windows.Forms.Tools.Controls.StatusBar

    Public Enum VisualStyle
        [Default] = 0
    End Enum

End Namespace
