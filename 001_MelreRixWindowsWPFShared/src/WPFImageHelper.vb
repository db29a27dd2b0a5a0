' Turns URIs, base64 text and image files into WPF bitmap sources, and renders an on-screen
' element into a clipboard image. Each bitmap is configured between BeginInit and EndInit, and the
' source must be set inside that pair. The file-based methods copy the whole file into memory and
' close it before decoding. The methods share no state.
Imports System.Windows.Media.Imaging
Imports System.Windows
Imports System.Windows.Media
Imports System.IO


Public Class WPFImageHelper


#Region "CreateImageSourceFromBase64String"


    Public Shared Function CreateImageSource(uri As Uri) As ImageSource

        Dim bitmap As New BitmapImage
        bitmap.BeginInit()


        bitmap.UriSource = uri

        bitmap.EndInit()


        Return bitmap
    End Function

    Public Shared Function CreateImageSourceFromBase64String(base64String As String) As ImageSource

        Dim bytes As Byte() = System.Convert.FromBase64String(base64String)

        '// Init memory stream to hold data.
        Dim ms As New System.IO.MemoryStream(bytes, 0, bytes.Length)
        ms.Write(bytes, 0, bytes.Length)
        ' Rewinds so the bitmap decodes from the first byte rather than from the end left by
        ' Write.
        ms.Seek(0, SeekOrigin.Begin)

        '// Init bitmap.
        Dim bitmap As New BitmapImage
        bitmap.BeginInit()


        bitmap.StreamSource = ms

        bitmap.EndInit()


        Return bitmap
    End Function
#End Region

#Region "GetImageSource"
    Public Shared Function GetImageSource(imagePath As String) As ImageSource

        ' Returns Nothing for a missing path, so callers must check; CreateBitmapImage has no such
        ' guard and lets FileStream throw.
        If Not IO.File.Exists(imagePath) Then Return Nothing
        Dim bitmap As BitmapImage

        '// Init memory stream to hold data.
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim fs As System.IO.FileStream = New System.IO.FileStream(imagePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
        ' Sizing the stream first makes GetBuffer expose fs.Length bytes that Read fills in place,
        ' with no second copy.
        ms.SetLength(fs.Length)
        fs.Read(ms.GetBuffer, 0, CType(fs.Length, Integer))
        ms.Flush()
        ' The file is released here; the bitmap decodes only from the memory stream.
        fs.Close()

        '// Init bitmap.
        bitmap = New BitmapImage()
        bitmap.BeginInit()
        bitmap.StreamSource = ms

        bitmap.EndInit()


        Return bitmap
    End Function


    Public Shared Function CreateBitmapImage(imageFilePath As String) As BitmapImage

        '// Init memory stream to hold data.
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim fs As System.IO.FileStream = New System.IO.FileStream(imageFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)

        ms.SetLength(fs.Length)
        fs.Read(ms.GetBuffer, 0, CType(fs.Length, Integer))
        ms.Flush()
        fs.Close()

        '// Init bitmap.
        Dim bImg As New BitmapImage()
        With bImg
            .BeginInit()
            .StreamSource = ms

            .EndInit()
        End With


        Return bImg
    End Function
#End Region


    Public Shared Sub CopyControlImageToClipboard(ctrl As FrameworkElement)

        Dim width As Double = ctrl.ActualWidth
        Dim height As Double = ctrl.ActualHeight
        ' Left unassigned, so it is (0,0) and the rectangle starts at the bitmap's top-left
        ' corner.
        Dim origin As Point

        Dim bitmap As RenderTargetBitmap

        ' At 96 DPI one pixel equals one device-independent unit, so a 100.4 by 50.6 element
        ' becomes a 100 by 51 pixel bitmap.
        bitmap = New RenderTargetBitmap(CInt(Math.Round(width)), CInt(Math.Round(height)), 96, 96, PixelFormats.[Default])

        Dim visual = New DrawingVisual()

        Using ctx = visual.RenderOpen()

            ' Painting through a VisualBrush draws the element at the origin, ignoring its offset
            ' within its parent.
            Dim brush = New VisualBrush(ctrl)

            ctx.DrawRectangle(brush, Nothing, New Rect(origin, New Size(width, height)))

        End Using

        bitmap.Render(visual)
        System.Windows.Clipboard.SetImage(bitmap)
    End Sub


End Class
