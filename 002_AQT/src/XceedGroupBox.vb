Imports System.ComponentModel

''' <summary>
''' ParentControlDesigner lets other controls be dropped into the box at design time.
''' </summary>
<Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> _
Public Class XceedGroupBox
Inherits Control

#Region "XceedGroupBox Declarations"

   ''' <summary>
   ''' CornerSize is the arc radius; OnPaint passes double this size to AddArc.
   ''' </summary>
   Private Shared ReadOnly DefaultCornerSize As New Size(4, 4)

   Private m_cornerSize As Size = DefaultCornerSize

   Private Shared ReadOnly DefaultBorderColor As Color = Color.FromArgb(188, 188, 198)

   Private m_borderColor As Color = DefaultBorderColor

   ''' <summary>
   ''' One shared Font instance is the default. ShouldSerializeTextFont compares against it by
   ''' reference.
   ''' </summary>
   Private Shared ReadOnly DefaultTextFont As New Font("Verdana", 8.25F, FontStyle.Bold, GraphicsUnit.Point, Byte.MinValue)

   Private m_textFont As Font = DefaultTextFont

   Private Shared ReadOnly DefaultTextColor As Color = Color.FromArgb(216, 84, 2)

   Private m_textColor As Color = DefaultTextColor

#End Region


#Region "Xceed Constructors"

   Sub New()
      ' ContainerControl makes the box act as a container. Not being Selectable and having no tab
      ' stop sends focus to its children instead.
      Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.ContainerControl Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint, True)
      Me.SetStyle(ControlStyles.Selectable, False)
      Me.TabStop = False
   End Sub

#End Region


#Region "XceedGroupBox Public Members"
#Region "CornerSize"

   Public Property CornerSize() As Size

      Get
         Return (m_cornerSize)
      End Get

      Set(Value As Size)
         m_cornerSize = Value
         Me.Invalidate()
      End Set
   End Property

   ''' <summary>
   ''' The designer finds ShouldSerialize and Reset methods by name, so renaming the property means
   ''' renaming these too.
   ''' </summary>
   Private Function ShouldSerializeCornerSize() As Boolean
      Return (Not m_cornerSize.Equals(DefaultCornerSize))
   End Function

   Private Sub ResetCornerSize()
      'This sub is used for the Designer so that the user can reset the CornerSize
      'to its default value its property grid context menu.
      m_cornerSize = DefaultCornerSize
      Me.Invalidate()
   End Sub

#End Region


#Region "BorderColor"

   Public Property BorderColor() As Color

      Get
         Return m_borderColor
      End Get

      Set(Value As Color)
         m_borderColor = Value
         Me.Invalidate()
      End Set

   End Property

   Private Function ShouldSerializeBorderColor() As Boolean
      Return (Not m_borderColor.Equals(DefaultBorderColor))
   End Function

   Private Sub ResetBorderColor()
      'This sub is used for the Designer so that the user can reset the BorderColor
      'to its default value in its property grid context menu.
      m_borderColor = DefaultBorderColor
      Me.Invalidate()
   End Sub

#End Region


#Region "Text"

   Public Overrides Property Text() As String

      Get
         Return (MyBase.Text)
      End Get

      Set(Value As String)
         'The redraw is forced so that the border is drawn properly
         'when the Text property is changed. This also allows the
         'Text to be displayed properly in the property grid at
         'Designer time.

         MyBase.Text = Value
         Me.Invalidate()
      End Set

   End Property

#End Region


#Region "TextFont"

   Public Property TextFont() As Font

      Get
         Return (m_textFont)
      End Get

      Set(Value As Font)
         m_textFont = Value
         Me.Invalidate()
      End Set

   End Property

   Private Function ShouldSerializeTextFont() As Boolean
      ' The comparison is by reference, so any Font assigned in the designer, even one equal to
      ' the default, is serialized.
      Return (Not (m_textFont Is DefaultTextFont))
   End Function

   Private Sub ResetTextFont()
      'This sub is used for the Designer so that the user can reset the TextFont
      'to its default value in its property grid context menu.
      m_textFont = DefaultTextFont
      Me.Invalidate()
   End Sub

#End Region


#Region "TextColor"

   Public Property TextColor() As Color

      Get
         Return (m_textColor)
      End Get

      Set(Value As Color)
         m_textColor = Value
         Me.Invalidate()
      End Set

   End Property

   Private Function ShouldSerializeTextColor() As Boolean
      Return (Not m_textColor.Equals(DefaultTextColor))
   End Function

   Private Sub ResetTextColor()
      'This sub is used for the Designer so that the user can reset the TextColor
      'to its default value in its property grid context menu.
      m_textColor = DefaultTextColor
      Me.Invalidate()
   End Sub

#End Region
#End Region


#Region "XceedGroupBox Overrides"

   Protected Overrides Sub OnPaint(e As PaintEventArgs)

      ' Half the control Font height, rounded up first. For example, 13.4 becomes 14 and then 7.
      ' The label itself is drawn with TextFont, not with this font.
      Dim bounds As Rectangle = MyBase.ClientRectangle, labelOffset As Integer = CInt(CInt(Math.Ceiling(Me.Font.GetHeight(e.Graphics))) / 2)

      'Used to position the top of the control in order to draw the label in the top border.
      bounds.Y += labelOffset
      bounds.Height -= labelOffset

      'Needed or else the borders cease to be drawn at runtime.
      bounds.Width -= 1
      bounds.Height -= 1

      Dim path As New System.Drawing.Drawing2D.GraphicsPath()

      ' A zero or negative CornerSize in either direction falls back to square corners.
      If (m_cornerSize.Height > 0 AndAlso m_cornerSize.Width > 0) Then
         ' AddArc takes a bounding box, so a radius of 4x4 needs an 8x8 box.
         Dim doubleCornerSize As Size = New Size(m_cornerSize.Width * 2, m_cornerSize.Height * 2)

         'Upper-left corner
         path.AddArc(bounds.X, bounds.Y, doubleCornerSize.Width, doubleCornerSize.Height, 180, 90)
         'Upper-right corner
         path.AddArc(bounds.Right - doubleCornerSize.Width, bounds.Y, doubleCornerSize.Width, doubleCornerSize.Height, 270, 90)
         'Lower-right corner
         path.AddArc(bounds.Right - doubleCornerSize.Width, bounds.Bottom - doubleCornerSize.Height, doubleCornerSize.Width, doubleCornerSize.Height, 0, 90)
         'Lower-left corner
         path.AddArc(bounds.X, bounds.Bottom - doubleCornerSize.Height, doubleCornerSize.Width, doubleCornerSize.Height, 90, 90)
      Else
         path.AddRectangle(bounds)
      End If

      path.CloseFigure()

      'Needed or else the borders cease to be drawn at runtime.
      bounds.Width += 1
      bounds.Height += 1

      Dim labelBounds As RectangleF = RectangleF.Empty

      Using brush As New SolidBrush(m_textColor)

         ' The label starts at least 10 pixels in and clears wide corners. For example,
         ' CornerSize.Width 12 gives 15.
         Dim leftPadding As Integer = Math.Max(10, CornerSize.Width + 3)
         ' The padding is taken from both sides, so MeasureString wraps long text before the right
         ' corner.
         Dim textAreaWidth As Integer = bounds.Width - (leftPadding * 2)
         Dim paintText As String = Me.Text

         'Draw the label in the upper border if there is one,
         If paintText IsNot Nothing AndAlso paintText.Length <> 0 Then
            Dim labelSize As SizeF = e.Graphics.MeasureString(paintText, m_textFont, textAreaWidth)

            'The label text bounds is set in its final location and size.
            labelBounds = New RectangleF(leftPadding - 2, 0, CType(Math.Ceiling(labelSize.Width), Integer), CType(Math.Ceiling(labelSize.Height), Integer))

            ' The label sits at y = 0, above the border, which was moved down by labelOffset.
            e.Graphics.DrawString(paintText, m_textFont, brush, labelBounds)
         End If

      End Using

      ' The container scopes the clip and smoothing changes so MyBase.OnPaint gets the Graphics
      ' state as it was.
      Dim graphicsContainer As Drawing2D.GraphicsContainer = e.Graphics.BeginContainer

      Try
         If (Not labelBounds.IsEmpty) Then
            'The text should sit on the line, but care should be taken
            'not to draw the line over the text.

            labelBounds.X += 2
            labelBounds.Width -= 2
            labelBounds.Inflate(1, 0)
            ' The net change is X + 1 with the width unchanged, leaving a 1-pixel gap before the
            ' text. For example, a label drawn at 8 with width 50 clears the border from 9 to 59.
            e.Graphics.SetClip(labelBounds, System.Drawing.Drawing2D.CombineMode.Exclude)
         End If

         e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

         'The border is drawn the last so that the borders passes the label if the label
         'is vertically center aligned.
         Using borderPen As New Pen(m_borderColor, 1)
            ' Drawn under the clip set above, so the top line breaks where the label is.
            e.Graphics.DrawPath(borderPen, path)
         End Using

      Finally
         e.Graphics.EndContainer(graphicsContainer)
         path.Dispose()
      End Try

      MyBase.OnPaint(e)
   End Sub

#End Region

End Class
