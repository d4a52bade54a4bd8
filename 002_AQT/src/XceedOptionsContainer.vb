' A panel that fills its whole client area with BackColor on every paint and keeps 8 pixels of
' padding below docked children.
Imports Xceed.Editors
Imports Xceed.Grid
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Grid.Collections
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

Public Class XceedOptionsContainer
Inherits WinPanel

#Region "Constructors"

   Public Sub New()

      ' With Opaque and AllPaintingInWmPaint no separate background erase happens, so OnPaint must
      ' cover every pixel itself.
      Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.Opaque, True)
      Me.DockPadding.Bottom = 8

   End Sub

#End Region


#Region "Public Properties"

   ''' <summary>
   ''' Hidden from the property grid and from designer code, yet reads and writes still pass
   ''' straight to the base control.
   ''' </summary>
   <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Overrides Property BackColor() As Color
      Get
         Return MyBase.BackColor
      End Get
      Set(Value As Color)
         MyBase.BackColor = Value
      End Set
   End Property


   <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows ReadOnly Property DockPadding() As System.Windows.Forms.ScrollableControl.DockPaddingEdges
      Get
         Return (MyBase.DockPadding)
      End Get
   End Property

#End Region


#Region "Overridable Methods"

   Protected Overrides Sub OnPaint(e As PaintEventArgs)

      ' The fill always runs, whatever BackColor is, so the base paint draws over an already
      ' painted surface.
      Dim bounds As Rectangle = MyBase.ClientRectangle
      Using backColorBrush As New SolidBrush(BackColor)
         e.Graphics.FillRectangle(backColorBrush, bounds)
      End Using

      MyBase.OnPaint(e)

   End Sub

#End Region

End Class
