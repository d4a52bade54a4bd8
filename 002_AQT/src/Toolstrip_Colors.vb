''' <summary>
''' The colour table of the "x" toolbar style (opt_use_xp_toolbar): light, flat strips and menus
''' with a pale blue highlight for the item under the mouse.
''' </summary>
Friend Class Toolstrip_Colors
    Inherits ProfessionalColorTable

    ''' <summary>
    ''' All three toolbar gradient stops return the same colour, so the professional renderer's
    ''' gradient from begin through middle to end paints one flat fill.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripGradientBegin() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property
    Public Overrides ReadOnly Property ToolStripGradientMiddle() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property
    Public Overrides ReadOnly Property ToolStripGradientEnd() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property
    ''' <summary>
    ''' The border has the same colour as the background, so the strip's outline blends in and no
    ''' separate line shows.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripBorder() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property
    ''' <summary>
    ''' Menu strips get the same flat Control fill as the toolbars.
    ''' </summary>
    Public Overrides ReadOnly Property MenuStripGradientBegin() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property
    Public Overrides ReadOnly Property MenuStripGradientEnd() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property
    ''' <summary>
    ''' Drop-downs use the Window colour, and the image margin uses it too, so the icon column does
    ''' not stand apart from the menu body.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripDropDownBackground() As Color
        Get
            Return SystemColors.Window
        End Get
    End Property
    Public Overrides ReadOnly Property ImageMarginGradientBegin() As Color
        Get
            Return SystemColors.Window
        End Get
    End Property
    Public Overrides ReadOnly Property ImageMarginGradientMiddle() As Color
        Get
            Return SystemColors.Window
        End Get
    End Property
    Public Overrides ReadOnly Property ImageMarginGradientEnd() As Color
        Get
            Return SystemColors.Window
        End Get
    End Property
    ''' <summary>
    ''' The hover colour 229,243,255 is the same value TB_Renderer_Simple fills behind a selected
    ''' button, so both toolbar styles share one highlight.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedHighlight() As Color
        Get
            Return Color.FromArgb(229, 243, 255)
        End Get
    End Property
    Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As Color
        Get
            Return Color.FromArgb(229, 243, 255)
        End Get
    End Property
    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As Color
        Get
            Return Color.FromArgb(229, 243, 255)
        End Get
    End Property
    Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As Color
        Get
            Return Color.FromArgb(229, 243, 255)
        End Get
    End Property
    ''' <summary>
    ''' The outline 153,209,255 is darker than the fills it surrounds, so a hovered or pressed item
    ''' keeps a visible edge; TB_Renderer_Simple draws with the same pen colour.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedBorder() As Color
        Get
            Return Color.FromArgb(153, 209, 255)
        End Get
    End Property
    ''' <summary>
    ''' Pressed buttons use 204,232,255, a step darker than the hover fill, which matches the
    ''' pressed or checked fill of TB_Renderer_Simple.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedGradientBegin() As Color
        Get
            Return Color.FromArgb(204, 232, 255)
        End Get
    End Property
    Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As Color
        Get
            Return Color.FromArgb(204, 232, 255)
        End Get
    End Property
    Public Overrides ReadOnly Property ButtonPressedGradientEnd() As Color
        Get
            Return Color.FromArgb(204, 232, 255)
        End Get
    End Property
    ''' <summary>
    ''' Menu items under the mouse reuse the button hover colour and border, so menus and toolbars
    ''' highlight alike.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemSelected() As Color
        Get
            Return Color.FromArgb(229, 243, 255)
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemBorder() As Color
        Get
            Return Color.FromArgb(153, 209, 255)
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As Color
        Get
            Return Color.FromArgb(229, 243, 255)
        End Get
    End Property
    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As Color
        Get
            Return Color.FromArgb(229, 243, 255)
        End Get
    End Property
End Class
