Imports Xceed.Editors
Imports Xceed.Grid
Imports Xceed.Chart
Imports Xceed.Chart.Core
Imports Xceed.Grid.Collections
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

''' <summary>
''' Panel that hosts a grid inside a rounded 9x9-corner border. A Dock = Fill grid child has its
''' corners trimmed so its square edges don't paint over that border.
''' </summary>
Public Class XceedGridContainer
Inherits WinPanel

#Region "Declarations"
   '----------------------------------------------------------------------------------------
   Public Shared ReadOnly GridStyleSheet As StyleSheet
   '----------------------------------------------------------------------------------------
#End Region

#Region "Constructors"

   ''' <summary>
   ''' Runs once, before the type is first used. Every grid styled through SetGridStyle gets this
   ''' same StyleSheet instance, so a change made here reaches all of them.
   ''' </summary>
   Shared Sub New()

      'Ref.: Xceed Grid Control User's Guide, Section "Real-Life Applications / Implementing a Uniform Look"
      'and
      'The standard colors

      GridStyleSheet = New StyleSheet()

      'The Grid

      GridStyleSheet.Grid.BorderStyle = BorderStyle.None

      GridStyleSheet.Grid.BackColor = Color.White
      GridStyleSheet.Grid.ForeColor = Color.Black
      ' As the font is not set because GridElementStyle.DefaultFont of the StyleSheet is set to DefaultFont, we can not use GridStyleSheet.Grid.Font to get the font for the other specific
      ' GridElementStyle to inherit. GridElementStyle.DefaultFont logic works on the basis of look and feel default font but the actual font in exe is of size 8.25.
      GridStyleSheet.Grid.Font = New Font("Verdana", 8.25F)

      ' The inactive selection colours are a lighter shade of the active ones, so a grid without
      ' focus still shows its selection.
      GridStyleSheet.Grid.SelectionBackColor = Color.FromArgb(87, 104, 169)
      GridStyleSheet.Grid.SelectionForeColor = Color.White
      GridStyleSheet.Grid.InactiveSelectionBackColor = Color.FromArgb(176, 183, 214)
      GridStyleSheet.Grid.InactiveSelectionForeColor = Color.Black
      GridStyleSheet.Grid.GridLineColor = Color.LightGray

      'The Headers and Footers Area

      'FixedFooter will be inherited by FixedHeader
      'FixedHeader will be inherited by GroupDetailHeader and RepeatingColumnHeader
      'GroupDetailHeader will be inherited by GroupFooter, GroupHeader and GroupDetailFooter 
      GridStyleSheet.FixedFooter.ForeColor = Color.FromArgb(23, 40, 111)
      GridStyleSheet.FixedFooter.BackColor = Color.FromArgb(246, 246, 251)
      ' Headings and Footers are set to Bold font and color
      GridStyleSheet.FixedFooter.Font = New Font(GridStyleSheet.Grid.Font, FontStyle.Bold)
      ' FixedHeader copies the FixedFooter values, so FixedFooter, including its bold font, must
      ' be set above this point.
      GridStyleSheet.FixedHeader.ForeColor = GridStyleSheet.FixedFooter.ForeColor
      GridStyleSheet.FixedHeader.BackColor = GridStyleSheet.FixedFooter.BackColor
      GridStyleSheet.FixedHeader.Font = GridStyleSheet.FixedFooter.Font

      'GridHeader and GridFooter are located above the FixedFooter, must keep its background color
      GridStyleSheet.GridFooter.BackColor = Color.FromArgb(246, 246, 251)
      ' Copies GridFooter.BackColor, so GridFooter must be assigned first.
      GridStyleSheet.GridHeader.BackColor = GridStyleSheet.GridFooter.BackColor

      'The Column Manager Row
      GridStyleSheet.ColumnManagerRow.BackColor = Color.FromArgb(232, 233, 239)
      GridStyleSheet.ColumnManagerRow.ForeColor = Color.FromArgb(136, 53, 1)
      ' Built from Grid.Font, which must already be assigned above or this would start from a null
      ' font.
      GridStyleSheet.ColumnManagerRow.Font = New Font(GridStyleSheet.Grid.Font, FontStyle.Bold)
      ' The row selector pane uses the column manager row's background so both fixed strips match.
      GridStyleSheet.RowSelectorPane.BackColor = GridStyleSheet.ColumnManagerRow.BackColor

      'The GroupByRow and GroupByBox area.
      GridStyleSheet.GroupByRow.BackColor = Color.FromArgb(197, 197, 201)
      ' The GroupByBox cells reuse the ColumnManagerRow colours and font, so that row must be
      ' styled before this block.
      GridStyleSheet.GroupByRow.CellBackColor = GridStyleSheet.ColumnManagerRow.BackColor
      GridStyleSheet.GroupByRow.CellForeColor = GridStyleSheet.ColumnManagerRow.ForeColor
      GridStyleSheet.GroupByRow.CellFont = GridStyleSheet.ColumnManagerRow.Font

      'The Group Detail Margin and Headers and Footers.
      GridStyleSheet.GroupMargin.BackColor = Color.FromArgb(236, 236, 241)
      GridStyleSheet.GroupManagerRow.BackColor = GridStyleSheet.GroupMargin.BackColor

      'The Data Rows
      'GridStyleSheet is just a collection of styles, you need to add the styles you need

      'Array index [0] is always the Odd Row style
      GridStyleSheet.DataRows.Add(New VisualGridElementStyle())
      ' The index comes from the order of the Add calls, so swapping the two Add blocks swaps the
      ' odd and even styles.
      GridStyleSheet.DataRows(0).ForeColor = Color.FromArgb(23, 40, 111)
      GridStyleSheet.DataRows(0).BackColor = Color.FromArgb(254, 235, 200)

      'Array index [1] is always the Even Row style, we are not setting a BackColor
      'and let it inherit directly from GridStyleSheet.Grid.BackColor
      GridStyleSheet.DataRows.Add(New VisualGridElementStyle())
      GridStyleSheet.DataRows(1).ForeColor = Color.FromArgb(29, 50, 139)

   End Sub


   Public Sub New()

      ' With Opaque set, the system does not erase the background, so OnPaint must fill it itself.
      Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.Opaque, True)
      ' Two pixels of padding keep a docked child inside the rounded border drawn in OnPaint.
      Me.DockPadding.All = 2

   End Sub

#End Region


#Region "Public Shared Methods"

   ''' <summary>
   ''' Throws ArgumentNullException for Nothing rather than failing inside the grid.
   ''' </summary>
   Public Shared Sub SetGridStyle(gridControl As GridControl)

      If gridControl Is Nothing Then
         Throw New ArgumentNullException("gridControl")
      End If

      gridControl.ApplyStyleSheet(GridStyleSheet)

   End Sub

   Public Shared Sub SetGridStyle(detailGrid As DetailGrid)

      If detailGrid Is Nothing Then
         Throw New ArgumentNullException("detailGrid")
      End If

      detailGrid.ApplyStyleSheet(GridStyleSheet)

   End Sub

   ''' <summary>
   ''' Applies the shared stylesheet to the combo's drop-down grid but keeps that grid's own border.
   ''' Inactive selection colours are made equal to the active ones.
   ''' </summary>
   Public Shared Sub SetWinComboBoxStyle(winComboBox As WinComboBox)

      If winComboBox Is Nothing Then
         Throw New ArgumentNullException("winComboBox")
      End If

      Dim gridControl As GridControl = winComboBox.DropDownControl

      ' As the BorderStyle gets modified in the SetGridStyle method, we need
      ' to save the original BorderStyle and apply it again at the end of this
      ' method.

      Dim originalBorderStyle As BorderStyle = gridControl.BorderStyle
      ' The stylesheet sets BorderStyle.None, which is why the border style is read before this
      ' call.
      SetGridStyle(gridControl)

      'The DropDownControl is a sub-class of the Grid. It gets displayed on all
      'the mouse down events in the WinComboBox. In order to overcome the problem
      'of text appearing in selected color on the very first 'DropDown' of the
      'xceed grid DropDownCtrl, overriding selection colors after applying the stylesheet.
      gridControl.InactiveSelectionBackColor = gridControl.SelectionBackColor
      gridControl.InactiveSelectionForeColor = gridControl.SelectionForeColor

      ' The WinComboBox does handle the drawing of a border to its Grid control, and as
      ' such, the original BorderStyle is re-applied here.
      gridControl.BorderStyle = originalBorderStyle

   End Sub

#End Region


#Region "Public Properties"

   ''' <summary>
   ''' Hidden from the property grid and never serialized, so a BackColor chosen in the designer is
   ''' not written to designer code.
   ''' </summary>
   <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Overrides Property BackColor() As Color
      Get
         Return (MyBase.BackColor)
      End Get
      Set(Value As Color)
         MyBase.BackColor = Value
      End Set
   End Property


   ''' <summary>
   ''' Hidden from the designer so the 2-pixel padding set in the constructor is not serialized. The
   ''' returned edges object can still be changed in code.
   ''' </summary>
   <Browsable(False)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows ReadOnly Property DockPadding() As System.Windows.Forms.ScrollableControl.DockPaddingEdges
      Get
         Return (MyBase.DockPadding)
      End Get
   End Property

#End Region


#Region "Control Appearance"

   Protected Overrides Sub OnControlAdded(e As ControlEventArgs)

      Dim gridControl As GridControl
      ' Only GridControl children get their corners trimmed; any other child passes straight to
      ' the base handler.
      gridControl = TryCast(IIf(TypeOf (e.Control) Is GridControl, e.Control, Nothing), GridControl)
      If gridControl IsNot Nothing Then
         SetGridRegion(gridControl)
      End If

      MyBase.OnControlAdded(e)

   End Sub


   Protected Overrides Sub OnPaint(e As PaintEventArgs)

      '-------------------------------------------------------------------------
      ' Effectively fills the container's background with its BackColor
      '-------------------------------------------------------------------------

      Dim bounds As Rectangle = MyBase.ClientRectangle

      ' A Transparent BackColor skips the fill and only the border is drawn.
      If Not BackColor.Equals(Color.Transparent) Then
         Using backColorBrush As New SolidBrush(BackColor)
            e.Graphics.FillRectangle(backColorBrush, bounds)
         End Using
      End If

      ' This is the bounding box of each corner arc, giving a radius of 4.5 pixels.
      Dim cornerSize As New Size(9, 9)

      'For unbelievable reasons, we need always to substract 1 to these values. If we dont, we will not have a perfect
      'rounded rectangle (or maybe we do because of a bug in the GraphicsPath.AddArc() method. Take your pick.

      bounds.Width -= 1
      bounds.Height -= 1

      'If you want to change the border color used for the control, do it here (change the color assigned
      'to borderPen below).

      Using path As New GraphicsPath()
      ' The arcs go clockwise from the top-left corner: 180 to 270, 270 to 360, 0 to 90, 90 to 180
      ' degrees. CloseFigure joins the last arc back to the first, and the straight edges are the
      ' implicit lines between arcs.
      path.AddArc(bounds.X, bounds.Y, cornerSize.Width, cornerSize.Height, 180, 90)
      path.AddArc(bounds.Right - cornerSize.Width, bounds.Y, cornerSize.Width, cornerSize.Height, 270, 90)
      path.AddArc(bounds.Right - cornerSize.Width, bounds.Bottom - cornerSize.Height, cornerSize.Width, cornerSize.Height, 0, 90)
      path.AddArc(bounds.X, bounds.Bottom - cornerSize.Height, cornerSize.Width, cornerSize.Height, 90, 90)
      path.CloseFigure()

      bounds.Width += 1
      bounds.Height += 1

      Using borderPen As New Pen(Color.FromArgb(188, 188, 198))
         ' The Graphics object is shared with MyBase.OnPaint, so the smoothing mode is restored
         ' even if DrawPath throws.
         Dim originalSmoothingMode As SmoothingMode = e.Graphics.SmoothingMode
         Try
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            e.Graphics.DrawPath(borderPen, path)
         Finally
            e.Graphics.SmoothingMode = originalSmoothingMode
         End Try
      End Using
      End Using

      MyBase.OnPaint(e)

   End Sub


   Protected Overrides Sub OnResize(e As EventArgs)

      'This function is an interacting with OnControlAdded() function

      PerformLayout()
      ' PerformLayout runs first so the docked grid already has its new size when its region is
      ' rebuilt. Passing Nothing makes SetGridRegion find the grid among the children.
      SetGridRegion(Nothing)

      MyBase.OnResize(e)

   End Sub

#End Region


#Region "Private Methods"

   ''' <summary>
   ''' Only the first GridControl child is handled, and only when it is docked Fill; otherwise its
   ''' region is left as it was.
   ''' </summary>
   Private Sub SetGridRegion(gridControl As GridControl)

      If gridControl Is Nothing Then
         For Each c As Control In Controls
            gridControl = TryCast(IIf(TypeOf (c) Is GridControl, c, Nothing), GridControl)
            If gridControl IsNot Nothing Then
               Exit For
            End If
         Next
      End If

      If gridControl Is Nothing OrElse gridControl.Dock <> DockStyle.Fill Then
         Exit Sub
      End If

      Dim gridBounds As Rectangle = gridControl.ClientRectangle, previousRegion As Region = gridControl.Region
      Dim gridRegion As New Region(gridBounds)

      ' Each corner loses three pixels in an L shape. At the top-left these are (0,0), (1,0) and
      ' (0,1), matching the curve of the container's border.
      gridRegion.Exclude(New Rectangle(gridBounds.X, gridBounds.Y, 2, 1))
      gridRegion.Exclude(New Rectangle(gridBounds.X, gridBounds.Y + 1, 1, 1))
      gridRegion.Exclude(New Rectangle(gridBounds.X, gridBounds.Bottom - 1, 2, 1))
      gridRegion.Exclude(New Rectangle(gridBounds.X, gridBounds.Bottom - 2, 1, 1))
      gridRegion.Exclude(New Rectangle(gridBounds.Right - 2, gridBounds.Y, 2, 1))
      gridRegion.Exclude(New Rectangle(gridBounds.Right - 1, gridBounds.Y + 1, 1, 1))
      gridRegion.Exclude(New Rectangle(gridBounds.Right - 2, gridBounds.Bottom - 1, 2, 1))
      gridRegion.Exclude(New Rectangle(gridBounds.Right - 1, gridBounds.Bottom - 2, 1, 1))

      ' The control now holds the new region, so the replaced one is disposed.
      gridControl.Region = gridRegion

      If previousRegion IsNot Nothing Then
         previousRegion.Dispose()
      End If

   End Sub

#End Region

End Class
