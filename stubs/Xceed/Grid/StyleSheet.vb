' Stand-in for Xceed Grid for WinForms, which can't be had here.
' Style sheets (colours and fonts for the parts of a grid), gradient maps; load and save to a file.

Namespace Xceed.Grid

    Public Class GradientStop
        Public Sub New()
        End Sub
        Public Sub New(ByVal color As Color, ByVal offset As Integer)
            Me.Color = color
            Me.Offset = offset
        End Sub
        Public Property Color As Color
        Public Property Offset As Integer
    End Class

    Public Class GradientMap
        Private ReadOnly m_stops As New GradientMap_GradientStops()
        Public Property GradientMode As Xceed.UI.GradientMode = Xceed.UI.GradientMode.Vertical
        Public ReadOnly Property GradientStops As GradientMap_GradientStops
            Get
                Return m_stops
            End Get
        End Property
    End Class

    Public Class GradientMap_GradientStops
        Implements IEnumerable(Of GradientStop)
        Friend ReadOnly List As New List(Of GradientStop)
        Default Public ReadOnly Property Item(ByVal index As Integer) As GradientStop
            Get
                Return List(index)
            End Get
        End Property
        Public Sub Add(ByVal s As GradientStop)
            List.Add(s)
        End Sub
        Public Sub Clear()
            List.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of GradientStop) Implements IEnumerable(Of GradientStop).GetEnumerator
            Return List.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' <summary>Colours and fonts of one part of the grid.</summary>
    Public Class StyleSheet_Part
        Public Property BackColor As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property Font As Font
        Public Property GradientMap As GradientMap
        Public Property OverrideUIStyle As Boolean
        Public Property CellBackColor As Color = Color.Empty
        Public Property CellForeColor As Color = Color.Empty
        Public Property CellFont As Font
    End Class

    Public Class StyleSheet_Grid
        Inherits StyleSheet_Part
        Public Property BorderStyle As System.Windows.Forms.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Public Property ClipCurrentCellSelection As Boolean
        Public Property GridLineColor As Color = Color.Empty
        Public Property InactiveSelectionBackColor As Color = Color.Empty
        Public Property InactiveSelectionForeColor As Color = Color.Empty
        Public Property SelectionBackColor As Color = Color.Empty
        Public Property SelectionForeColor As Color = Color.Empty
        Public Property ShowFocusRectangle As Boolean = True
    End Class

    ''' <summary>The alternating styles of the data rows.</summary>
    Public Class StyleSheet_DataRows
        Implements IEnumerable(Of VisualGridElementStyle)
        Friend ReadOnly List As New List(Of VisualGridElementStyle)
        Default Public ReadOnly Property Item(ByVal index As Integer) As VisualGridElementStyle
            Get
                Return List(index)
            End Get
        End Property
        Public Sub Add(ByVal s As VisualGridElementStyle)
            List.Add(s)
        End Sub
        Public Sub Clear()
            List.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of VisualGridElementStyle) Implements IEnumerable(Of VisualGridElementStyle).GetEnumerator
            Return List.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' <summary>A set of styles for the parts of a grid, applied with GridControl.ApplyStyleSheet.</summary>
    Public Class StyleSheet

        Private ReadOnly m_parts As New Dictionary(Of String, StyleSheet_Part)
        Private ReadOnly m_grid As New StyleSheet_Grid()
        Private ReadOnly m_dataRows As New StyleSheet_DataRows()

        Public Sub New()
            For Each n As String In PartNames
                m_parts(n) = New StyleSheet_Part()
            Next
            m_parts("Grid") = m_grid
        End Sub

        Private Shared ReadOnly PartNames As String() = {"Grid", "ColumnManagerRow", "FixedFooter", "FixedHeader", "GridFooter", "GridHeader", "GroupByRow", "GroupFooter", "GroupManagerRow", "GroupMargin", "InsertionRow", "RowSelectorPane"}

        Public ReadOnly Property Grid As StyleSheet_Grid
            Get
                Return m_grid
            End Get
        End Property
        Public ReadOnly Property DataRows As StyleSheet_DataRows
            Get
                Return m_dataRows
            End Get
        End Property
        Public ReadOnly Property ColumnManagerRow As StyleSheet_Part
            Get
                Return m_parts("ColumnManagerRow")
            End Get
        End Property
        Public ReadOnly Property FixedFooter As StyleSheet_Part
            Get
                Return m_parts("FixedFooter")
            End Get
        End Property
        Public ReadOnly Property FixedHeader As StyleSheet_Part
            Get
                Return m_parts("FixedHeader")
            End Get
        End Property
        Public ReadOnly Property GridFooter As StyleSheet_Part
            Get
                Return m_parts("GridFooter")
            End Get
        End Property
        Public ReadOnly Property GridHeader As StyleSheet_Part
            Get
                Return m_parts("GridHeader")
            End Get
        End Property
        Public ReadOnly Property GroupByRow As StyleSheet_Part
            Get
                Return m_parts("GroupByRow")
            End Get
        End Property
        Public ReadOnly Property GroupFooter As StyleSheet_Part
            Get
                Return m_parts("GroupFooter")
            End Get
        End Property
        Public ReadOnly Property GroupManagerRow As StyleSheet_Part
            Get
                Return m_parts("GroupManagerRow")
            End Get
        End Property
        Public ReadOnly Property GroupMargin As StyleSheet_Part
            Get
                Return m_parts("GroupMargin")
            End Get
        End Property
        Public ReadOnly Property InsertionRow As StyleSheet_Part
            Get
                Return m_parts("InsertionRow")
            End Get
        End Property
        Public ReadOnly Property RowSelectorPane As StyleSheet_Part
            Get
                Return m_parts("RowSelectorPane")
            End Get
        End Property

        ' Predefined sheets: grid colours, header colours and alternating row colours.
        Private Shared Function Make(ByVal back As Color, ByVal fore As Color, ByVal header As Color, ByVal headerFore As Color, ByVal ParamArray rows As Color()) As StyleSheet
            Dim s As New StyleSheet()
            s.Grid.BackColor = back
            s.Grid.ForeColor = fore
            s.Grid.GridLineColor = ControlPaint.Dark(back, 0.05F)
            s.ColumnManagerRow.BackColor = header
            s.ColumnManagerRow.ForeColor = headerFore
            s.RowSelectorPane.BackColor = header
            s.GroupManagerRow.BackColor = header
            s.GroupManagerRow.ForeColor = headerFore
            s.FixedHeader.BackColor = header
            s.FixedHeader.ForeColor = headerFore
            For Each c As Color In rows
                s.DataRows.Add(New VisualGridElementStyle() With {.BackColor = c, .ForeColor = fore})
            Next
            Return s
        End Function

        Public Shared ReadOnly Property [Default] As StyleSheet
            Get
                Return Make(SystemColors.Window, SystemColors.WindowText, SystemColors.Control, SystemColors.ControlText, SystemColors.Window)
            End Get
        End Property
        Public Shared ReadOnly Property WinForm As StyleSheet
            Get
                Return Make(SystemColors.Window, SystemColors.WindowText, SystemColors.Control, SystemColors.ControlText, SystemColors.Window)
            End Get
        End Property
        Public Shared ReadOnly Property Classic As StyleSheet
            Get
                Return Make(Color.White, Color.Black, Color.Silver, Color.Black, Color.White)
            End Get
        End Property
        Public Shared ReadOnly Property Tan As StyleSheet
            Get
                Return Make(Color.OldLace, Color.Black, Color.Tan, Color.Black, Color.OldLace, Color.Linen)
            End Get
        End Property
        Public Shared ReadOnly Property Document As StyleSheet
            Get
                Return Make(Color.White, Color.Black, Color.White, Color.Black, Color.White)
            End Get
        End Property
        Public Shared ReadOnly Property Gradient As StyleSheet
            Get
                Return Make(Color.White, Color.Black, Color.LightSteelBlue, Color.Black, Color.White, Color.AliceBlue)
            End Get
        End Property
        Public Shared ReadOnly Property Army As StyleSheet
            Get
                Return Make(Color.DarkKhaki, Color.Black, Color.DarkOliveGreen, Color.White, Color.DarkKhaki, Color.Khaki)
            End Get
        End Property
        Public Shared ReadOnly Property InverseGreen As StyleSheet
            Get
                Return Make(Color.Black, Color.LimeGreen, Color.DarkGreen, Color.White, Color.Black)
            End Get
        End Property
        Public Shared ReadOnly Property Sunshine As StyleSheet
            Get
                Return Make(Color.LightYellow, Color.Black, Color.Gold, Color.Black, Color.LightYellow, Color.LemonChiffon)
            End Get
        End Property
        Public Shared ReadOnly Property Terminal As StyleSheet
            Get
                Return Make(Color.Black, Color.White, Color.DimGray, Color.White, Color.Black)
            End Get
        End Property
        Public Shared ReadOnly Property TheBlues As StyleSheet
            Get
                Return Make(Color.AliceBlue, Color.Navy, Color.SteelBlue, Color.White, Color.AliceBlue, Color.LightSteelBlue)
            End Get
        End Property
        Public Shared ReadOnly Property TheLargeBlues As StyleSheet
            Get
                Dim s As StyleSheet = TheBlues
                s.Grid.Font = New Font(Control.DefaultFont.FontFamily, 11)
                Return s
            End Get
        End Property
        Public Shared ReadOnly Property Office2007Blue As StyleSheet
            Get
                Return Make(Color.White, Color.Black, Color.FromArgb(191, 219, 255), Color.FromArgb(21, 66, 139), Color.White, Color.FromArgb(227, 239, 255))
            End Get
        End Property
        Public Shared ReadOnly Property Office2007Gray As StyleSheet
            Get
                Return Make(Color.White, Color.Black, Color.FromArgb(208, 212, 221), Color.Black, Color.White, Color.FromArgb(240, 240, 240))
            End Get
        End Property

        ''' <summary>Writes the sheet as lines Part.Property=value.</summary>
        Public Sub Save(ByVal path As String, ByVal overwrite As Boolean)
            If Not overwrite AndAlso System.IO.File.Exists(path) Then Throw New System.IO.IOException("The file exists: " & path)
            Dim fc As New FontConverter()
            Dim lines As New List(Of String)
            For Each kv In m_parts
                Dim p As StyleSheet_Part = kv.Value
                lines.Add(kv.Key & ".BackColor=" & p.BackColor.ToArgb())
                lines.Add(kv.Key & ".ForeColor=" & p.ForeColor.ToArgb())
                lines.Add(kv.Key & ".CellBackColor=" & p.CellBackColor.ToArgb())
                lines.Add(kv.Key & ".CellForeColor=" & p.CellForeColor.ToArgb())
                If p.Font IsNot Nothing Then lines.Add(kv.Key & ".Font=" & fc.ConvertToInvariantString(p.Font))
            Next
            lines.Add("Grid.GridLineColor=" & m_grid.GridLineColor.ToArgb())
            lines.Add("Grid.SelectionBackColor=" & m_grid.SelectionBackColor.ToArgb())
            lines.Add("Grid.SelectionForeColor=" & m_grid.SelectionForeColor.ToArgb())
            lines.Add("Grid.InactiveSelectionBackColor=" & m_grid.InactiveSelectionBackColor.ToArgb())
            lines.Add("Grid.InactiveSelectionForeColor=" & m_grid.InactiveSelectionForeColor.ToArgb())
            lines.Add("Grid.BorderStyle=" & CInt(m_grid.BorderStyle))
            For Each r As VisualGridElementStyle In m_dataRows.List
                lines.Add("DataRows=" & r.BackColor.ToArgb() & "," & r.ForeColor.ToArgb())
            Next
            System.IO.File.WriteAllLines(path, lines)
        End Sub

        Public Shared Function Load(ByVal path As String) As StyleSheet
            Dim s As New StyleSheet()
            Dim fc As New FontConverter()
            For Each line As String In System.IO.File.ReadAllLines(path)
                Dim eq As Integer = line.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim key As String = line.Substring(0, eq), v As String = line.Substring(eq + 1)
                If key = "DataRows" Then
                    Dim a As String() = v.Split(","c)
                    s.DataRows.Add(New VisualGridElementStyle() With {.BackColor = Color.FromArgb(CInt(a(0))), .ForeColor = Color.FromArgb(CInt(a(1)))})
                    Continue For
                End If
                Dim dot As Integer = key.IndexOf("."c)
                If dot < 0 OrElse Not s.m_parts.ContainsKey(key.Substring(0, dot)) Then Continue For
                Dim part As StyleSheet_Part = s.m_parts(key.Substring(0, dot))
                Dim prop As String = key.Substring(dot + 1)
                If prop = "Font" Then
                    part.Font = DirectCast(fc.ConvertFromInvariantString(v), Font)
                ElseIf prop = "BorderStyle" Then
                    s.Grid.BorderStyle = CType(CInt(v), System.Windows.Forms.BorderStyle)
                Else
                    Dim pi = part.GetType().GetProperty(prop)
                    If pi IsNot Nothing AndAlso pi.PropertyType Is GetType(Color) Then pi.SetValue(part, Color.FromArgb(CInt(v)), Nothing)
                End If
            Next
            Return s
        End Function
    End Class

End Namespace
