Imports System.Windows.Media
Imports System.Windows.Media.Imaging

''' <summary>
''' Pictures of WPF windows and controls for reports and the clipboard.
''' </summary>
Public Class clsScreenUtilities
    ''' <summary>The visual rendered at the given resolution, as a bitmap.</summary>
    Public Shared Function ControlToImage(target As System.Windows.Media.Visual, dpiX As Double, dpiY As Double) As System.Drawing.Bitmap
        Using ms As New IO.MemoryStream
            RenderToPng(target, dpiX, dpiY, ms)
            ms.Position = 0
            Using inner As New System.Drawing.Bitmap(ms)
                Return New System.Drawing.Bitmap(inner)
            End Using
        End Using
    End Function

    ''' <summary>The visual rendered at scale × 96 dpi into a temporary .png file, whose path is returned.</summary>
    Public Function CaptureScreenObject(target As System.Windows.Media.Visual, scale As Single) As String
        Dim fileName As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName & ".png")
        Using fs As New IO.FileStream(fileName, IO.FileMode.Create)
            RenderToPng(target, 96 * scale, 96 * scale, fs)
        End Using
        Return fileName
    End Function

    Private Shared Sub RenderToPng(target As System.Windows.Media.Visual, dpiX As Double, dpiY As Double, output As IO.Stream)
        Dim bounds As System.Windows.Rect = VisualTreeHelper.GetDescendantBounds(target)
        Dim rtb As New RenderTargetBitmap(CInt(Math.Ceiling(bounds.Width * dpiX / 96)), CInt(Math.Ceiling(bounds.Height * dpiY / 96)), dpiX, dpiY, PixelFormats.Pbgra32)
        Dim dv As New DrawingVisual
        Using ctx As DrawingContext = dv.RenderOpen()
            ctx.DrawRectangle(New VisualBrush(target), Nothing, New System.Windows.Rect(New System.Windows.Point(), bounds.Size))
        End Using
        rtb.Render(dv)
        Dim encoder As New PngBitmapEncoder
        encoder.Frames.Add(BitmapFrame.Create(rtb))
        encoder.Save(output)
    End Sub
End Class
