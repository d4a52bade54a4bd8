' Stand-in for Xceed Chart for WinForms (namespace Xceed.Chart.Standard), which can't be had here: labels, fill effects and image export of the plain chart.

Namespace Xceed.Chart.Standard

    Public Class Background
        Public ReadOnly Property FillEffect As New Background_FillEffect()
    End Class

    Public Class Background_FillEffect
        Public Property Color As System.Drawing.Color = System.Drawing.Color.White

        Public Sub ShowEditor()
            Xceed.Chart.EditorDialog.Edit(Me, "Background")
        End Sub
    End Class

    ''' <summary>A text shown above (header) or below (footer) the chart.</summary>
    Public Class ChartLabel
        Friend IsHeader As Boolean

        Public Property HorizontalMargin As Integer = 50
        Public Property VerticalMargin As Integer
        Public Property Text As String = ""
        Public ReadOnly Property TextProps As New ChartLabel_TextProps()
    End Class

    Public Class ChartLabel_TextProps
        Public ReadOnly Property Backplane As New ChartLabel_TextProps_Backplane()
        Public Property Font As System.Drawing.Font = System.Windows.Forms.Control.DefaultFont
        Public Property Orientation As Integer
        Public Property TabSizeInSpaces As Integer = 4

        Public Sub ShowEditor()
            Xceed.Chart.EditorDialog.Edit(Me, "Label text")
        End Sub
    End Class

    Public Class ChartLabel_TextProps_Backplane
        Public Property Visible As Boolean
    End Class

    Public Class ChartLabelCollection
        Implements IEnumerable(Of ChartLabel)

        Private ReadOnly _items As New List(Of ChartLabel)

        Default Public ReadOnly Property Item(index As Integer) As ChartLabel
            Get
                Return _items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Function AddHeader(text As String) As ChartLabel
            Return AddLabel(text, True)
        End Function

        Public Function AddFooter(text As String) As ChartLabel
            Return AddLabel(text, False)
        End Function

        Friend Function AddLabel(text As String, header As Boolean) As ChartLabel
            Dim l As New ChartLabel()
            l.Text = text
            l.IsHeader = header
            l.VerticalMargin = If(header, 2, 98)
            _items.Add(l)
            Return l
        End Function

        Public Sub RemoveAsReferense(label As ChartLabel)
            _items.Remove(label)
        End Sub

        Public Sub RemoveAt(index As Integer)
            _items.RemoveAt(index)
        End Sub

        Friend Sub Clear()
            _items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ChartLabel) Implements IEnumerable(Of ChartLabel).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    ''' <summary>How an area is filled: here a plain colour.</summary>
    Public Class FillEffect
        Public Property Color As System.Drawing.Color = System.Drawing.Color.SteelBlue

        Public Sub New()
        End Sub

        Public Sub New(color As System.Drawing.Color)
            Me.Color = color
        End Sub

        Public Function ShowEditor() As Boolean
            Return Xceed.Chart.EditorDialog.Edit(Me, "Fill")
        End Function
    End Class

    Public Class LineProperties
        Friend ReadOnly Width As Integer
        Friend ReadOnly Color As System.Drawing.Color

        Public Sub New(width As Integer, color As System.Drawing.Color)
            Me.Width = width
            Me.Color = color
        End Sub
    End Class

    ''' <summary>Writes the chart, drawn plainly, to an image file.</summary>
    Public Class ImageExport
        Private ReadOnly _owner As Xceed.Chart.ChartControl

        Friend Sub New(owner As Xceed.Chart.ChartControl)
            _owner = owner
        End Sub

        Public Sub SaveToImageFile(fileName As String, size As System.Drawing.Size, pixelFormat As System.Drawing.Imaging.PixelFormat, format As System.Drawing.Imaging.ImageFormat, quality As Integer, transparent As Boolean)
            Dim w As Integer = Math.Max(1, size.Width)
            Dim h As Integer = Math.Max(1, size.Height)
            ' The pixelFormat and transparent arguments are ignored in this stub: the bitmap is
            ' always 32-bit ARGB and is saved with no transparency handling. The library, by
            ' contrast, takes these arguments to set the exported image's pixel format and
            ' transparency.
            Using bmp As New System.Drawing.Bitmap(w, h, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                    Xceed.Chart.Renderer.Draw(_owner, g, New System.Drawing.Rectangle(0, 0, w, h))
                End Using
                ' Written through a managed stream, so the file's path is mapped as the program's other files are.
                Using fs As New System.IO.FileStream(fileName, System.IO.FileMode.Create)
                If format.Equals(System.Drawing.Imaging.ImageFormat.Jpeg) Then
                    Dim codec As System.Drawing.Imaging.ImageCodecInfo = Nothing
                    For Each c As System.Drawing.Imaging.ImageCodecInfo In System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
                        If c.FormatID = format.Guid Then codec = c
                    Next
                    If codec IsNot Nothing Then
                        Using ps As New System.Drawing.Imaging.EncoderParameters(1)
                            ps.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Math.Max(0, Math.Min(100, quality))))
                            bmp.Save(fs, codec, ps)
                        End Using
                        Return
                    End If
                End If
                bmp.Save(fs, format)
                End Using
            End Using
        End Sub

        Public Sub ShowDialog()
            Using dlg As New System.Windows.Forms.SaveFileDialog()
                dlg.Filter = "PNG (*.png)|*.png|JPEG (*.jpg)|*.jpg|Bitmap (*.bmp)|*.bmp|GIF (*.gif)|*.gif|TIFF (*.tif)|*.tif"
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return
                Dim fmt As System.Drawing.Imaging.ImageFormat
                Select Case System.IO.Path.GetExtension(dlg.FileName).ToLowerInvariant()
                    Case ".jpg", ".jpeg" : fmt = System.Drawing.Imaging.ImageFormat.Jpeg
                    Case ".bmp" : fmt = System.Drawing.Imaging.ImageFormat.Bmp
                    Case ".gif" : fmt = System.Drawing.Imaging.ImageFormat.Gif
                    Case ".tif", ".tiff" : fmt = System.Drawing.Imaging.ImageFormat.Tiff
                    Case Else : fmt = System.Drawing.Imaging.ImageFormat.Png
                End Select
                SaveToImageFile(dlg.FileName, New System.Drawing.Size(_owner.Width, _owner.Height), System.Drawing.Imaging.PixelFormat.Format32bppArgb, fmt, 100, False)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' This stub's watermark collection has no members, unlike the library's, which holds the
    ''' chart's watermarks.
    ''' </summary>
    Public Class WatermarkCollection
    End Class

End Namespace
