''' <summary>
''' Clickable label of the connect window's side menu. It shows BaseColor normally, MouseOverColor
''' under the mouse and CheckedColor while Checked, with the matching fore colours. With
''' CheckOnClick a click checks it.
''' </summary>
Friend Class userlabel
    Inherits Label

    ''' <summary>
    ''' Only init_colors and the Checked setter change this; the hover flag and this flag together
    ''' decide which of the three colour pairs is shown.
    ''' </summary>
    Private m_checked As Boolean
    Private m_mouseover As Boolean
    ''' <summary>
    ''' init_colors replaces m_basefore with the current ForeColor whenever the label is neither
    ''' checked nor under the mouse, so a ForeColor set from outside becomes the normal text colour.
    ''' </summary>
    Private m_basecolor As Color = SystemColors.Control
    Private m_basefore As Color = SystemColors.ControlText
    Private m_checkedcolor As Color = SystemColors.MenuHighlight
    Private m_checkedfore As Color = SystemColors.HighlightText
    Private m_overcolor As Color = SystemColors.MenuHighlight
    Private m_overfore As Color = SystemColors.HighlightText

    Public Property CheckOnClick As Boolean

    Public Sub New()
        MyBase.New()
        AutoSize = False
        Cursor = Cursors.Hand
    End Sub

    Public Property Checked() As Boolean
        Get
            Return m_checked
        End Get
        Set(ByVal value As Boolean)
            m_checked = value
            init_colors()
        End Set
    End Property

    Public Property BaseColor() As Color
        Get
            Return m_basecolor
        End Get
        Set(ByVal value As Color)
            m_basecolor = value
            init_colors()
        End Set
    End Property

    Public Property CheckedColor() As Color
        Get
            Return m_checkedcolor
        End Get
        Set(ByVal value As Color)
            m_checkedcolor = value
            init_colors()
        End Set
    End Property

    Public Property CheckedForeColor() As Color
        Get
            Return m_checkedfore
        End Get
        Set(ByVal value As Color)
            m_checkedfore = value
            init_colors()
        End Set
    End Property

    Public Property MouseOverColor() As Color
        Get
            Return m_overcolor
        End Get
        Set(ByVal value As Color)
            ' Unlike the other colour setters this one does not repaint; the new colour shows at
            ' the next mouse enter.
            m_overcolor = value
        End Set
    End Property

    Public Property MouseOverForeColor() As Color
        Get
            Return m_overfore
        End Get
        Set(ByVal value As Color)
            m_overfore = value
        End Set
    End Property

    ''' <summary>
    ''' Takes the current fore colour as the normal one and paints the label for its state.
    ''' </summary>
    Public Sub init_colors()
        If Not m_checked And Not m_mouseover Then
            ' The fore colour is adopted only if it is neither highlight fore colour: on mouse
            ' leave ForeColor still holds m_overfore, and without this check the hover colour
            ' would become the normal one.
            If ForeColor <> m_checkedfore And ForeColor <> m_overfore Then m_basefore = ForeColor
        End If
        ' Hover is tested first, so a checked label under the mouse shows the mouse-over colours.
        If m_mouseover Then
            MyBase.BackColor = m_overcolor
            MyBase.ForeColor = m_overfore
        ElseIf m_checked Then
            MyBase.BackColor = m_checkedcolor
            MyBase.ForeColor = m_checkedfore
        Else
            MyBase.BackColor = m_basecolor
            MyBase.ForeColor = m_basefore
        End If
    End Sub

    ''' <summary>
    ''' Moves the text clear of a left-aligned image.
    ''' </summary>
    Public Sub SetTextPosition()
        If Image Is Nothing Then
            Padding = New Padding(0)
        ElseIf ImageAlign = ContentAlignment.MiddleLeft Or ImageAlign = ContentAlignment.TopLeft Or ImageAlign = ContentAlignment.BottomLeft Then
            ' The left padding is the image width plus 4, less one per leading space of the text:
            ' a 16-pixel image and the text "  Open" give 16 + 4 - 6 + 4 = 18.
            Padding = New Padding(Image.Width + 4 - Len(Text) + Len(Text.TrimStart), 0, 0, 0)
            If Padding.Left < 0 Then Padding = New Padding(0)
        End If
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        m_mouseover = True
        init_colors()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        m_mouseover = False
        init_colors()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' A click only ever checks; unchecking is left to code that sets Checked to False. It runs
        ' before the base OnClick, so Click handlers already see the new state.
        If CheckOnClick Then Checked = True
        MyBase.OnClick(e)
    End Sub
End Class
