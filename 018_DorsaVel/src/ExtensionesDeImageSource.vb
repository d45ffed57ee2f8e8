' Converts WPF bitmaps to encoded bytes, streams, files and GDI+ bitmaps, loads a bitmap from a
' stream, and builds new images that put a text badge or a second image in the bottom-right
' corner. ToStream picks its encoder through Encoder, and ToByteArray, ToImageBytes and SaveInto
' all build on ToStream, so they share its format rules; ToBitmap encodes PNG on its own. The two
' overlay methods record drawing commands into a DrawingVisual, size their parts with
' CalculateRelativeSize against a 32-unit reference width, and return a DrawingImage rather than a
' bitmap.
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports ValmeZo
Imports Sydadex.Sql

Public Module ExtensionesDeImageSource

    ''' <summary>
    ''' Maps a file extension to a new WPF encoder; only Bmp, jpeg, Png and Tiff have one, and any
    ''' other value throws NotImplementedException, which then surfaces from ToStream, ToByteArray
    ''' and SaveInto. A fresh instance is built per call because frames added to an encoder stay in
    ''' it.
    ''' </summary>
    Private Function Encoder(ext As Common.FileExtensions) As BitmapEncoder
        Select Case ext
            Case FileExtensions.Bmp
                Return New BmpBitmapEncoder
            Case FileExtensions.jpeg
                Return New JpegBitmapEncoder
            Case FileExtensions.Png
                Return New PngBitmapEncoder
            Case FileExtensions.Tiff
                Return New TiffBitmapEncoder
            Case Else
                Throw New NotImplementedException
        End Select
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToByteArray(img As BitmapSource, ext As FileExtensions) As Byte()
        Using ms = ToStream(img, ext)
            Return ms.ToArray()
        End Using
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToStream(img As BitmapSource, ext As FileExtensions) As MemoryStream
        ' The caller owns the returned MemoryStream and must dispose it; nothing rewinds it after
        ' Save, so its position is left after the encoded data.
        Dim enc = Encoder(ext)
        ' The source becomes the single frame, so the output holds exactly one image even for
        ' TIFF.
        enc.Frames.Add(BitmapFrame.Create(img))
        Dim stream = New MemoryStream()
        enc.Save(stream)
        Return stream
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToImageBytes(img As BitmapImage) As IImageBytes
        ' Always encodes as PNG, whatever the image was loaded from, so the IImageBytes holds PNG
        ' data.
        Dim array = img.ToByteArray(FileExtensions.Png)
        Dim bytes As IImageBytes = New ImageBytes(array)
        Return bytes
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub SaveInto(img As BitmapSource, file As FileLocation)
        ' The format comes from the target's own extension, so a file whose extension Encoder does
        ' not handle throws inside ToStream before WriteStream is reached.
        Using stream = img.ToStream(file.FileExtension)
            file.WriteStream(stream)
        End Using
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetStream(bmp As BitmapImage, stream As IO.Stream)
        ' StreamSource can only be set between BeginInit and EndInit; EndInit loads the image, and
        ' Freeze then makes it read-only so it can be used from threads other than the one that
        ' created it.
        bmp.BeginInit()
        bmp.StreamSource = stream
        bmp.EndInit()
        bmp.Freeze()
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function ToBitmap(img As ImageSource) As System.Drawing.Bitmap
        Using stream = New IO.MemoryStream()
            Dim pngEncoder As New PngBitmapEncoder()
            ' CType throws InvalidCastException when the source is not a BitmapSource, such as the
            ' DrawingImage that AddAnotation or AddImageAtCorner return.
            pngEncoder.Frames.Add(BitmapFrame.Create(CType(img, BitmapSource)))
            pngEncoder.Save(stream)
            stream.Flush()
            Return CType(System.Drawing.Image.FromStream(stream), System.Drawing.Bitmap)
        End Using
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function AddAnotation(img As ImageSource, text As String) As ImageSource
        If img Is Nothing OrElse text.IsNullOrEmpty OrElse text = "0" Then Return img
        Dim drawingVisual = New DrawingVisual()
        ' Only the width drives the scaling, and the image is drawn as a square of that width
        ' while the badge's vertical position uses img.Height, so a non-square input is stretched
        ' to a square.
        Dim imageWidth As Double = img.Width

        ' Configuración relativa basada en el tamaño de la imagen
        Using drawingContext As DrawingContext = drawingVisual.RenderOpen()

            Dim scaleTextBackgroundRectFontBaseNumber As Double = 11
            Dim scalePaddingBaseNumber As Double = 2
            Dim scaleTextCuadrantMarginBaseNumber As Double = 5
            Dim scaleFontSizeBase As Double = 8
            Dim imageBaseWidthForCalc As Double = 32

            ' At the 32-unit reference width these stay 11 for badge height, 2 for padding and 8
            ' for font size; at width 16 they become 8.25, 1.5 and 6.
            Dim scaleTextBackgroundRectFont As Double = CalculateRelativeSize(imageWidth, imageBaseWidthForCalc, scaleTextBackgroundRectFontBaseNumber)
            Dim scalePadding As Double = CalculateRelativeSize(imageWidth, imageBaseWidthForCalc, scalePaddingBaseNumber)
            Dim scaleTextCuadrantMargin As Double = CalculateRelativeSize(imageWidth, imageBaseWidthForCalc, scaleTextCuadrantMarginBaseNumber)
            Dim scaleFontSize As Double = CalculateRelativeSize(imageWidth, imageBaseWidthForCalc, scaleFontSizeBase)

            ' Dibuja la imagen escalada
            drawingContext.DrawImage(img, New Rect(New Size(imageWidth, imageWidth))) ' Dibuja en (0,0) con el tamaño calculado

            ' TEXT
            Dim txt = New FormattedText(text, Globalization.CultureInfo.InvariantCulture, FlowDirection.LeftToRight,
                New Typeface("Segoe UI"), scaleFontSize,
                Brushes.White, CronoApplication.PixelsPerDip)

            'BORDER
            Dim widthBorder = 1
            Dim pen = New Pen(Brushes.Black, widthBorder)

            'RECT SIZE
            Dim rectWidth As Double = txt.Width + 2 * scalePadding
            ' The badge is the measured text width plus padding on both sides, with a fixed scaled
            ' height rather than the text's own height; text 10 wide at width 32 gives a badge 14
            ' wide and 11 high.
            Dim rectSize = New Size(rectWidth, scaleTextBackgroundRectFont)
            ' Putting the badge's top at Height minus its height places its bottom edge on the
            ' image's bottom edge.
            Dim rectPosY As Double = img.Height - scaleTextBackgroundRectFont

            'RECT POS
            Dim rectPos = New Point(imageWidth - rectWidth, rectPosY)

            'DRAW
            drawingContext.DrawRoundedRectangle(Brushes.IndianRed, pen, New Rect(rectPos, rectSize), 2, 2)

            'TEXT POS
            Dim txtPosX As Double = imageWidth - rectWidth + scalePadding
            ' Text starts one padding in from the badge's left edge at the badge's top, so it ends
            ' one padding before the image's right edge.
            Dim txtPos = New Point(txtPosX, rectPosY)

            'DRAW
            drawingContext.DrawText(txt, txtPos)

        End Using

        ' Convierte el DrawingVisual a DrawingImage
        Dim drawingImage = New DrawingImage(drawingVisual.Drawing)
        ' The result wraps the recorded drawing and is not a BitmapSource, so ToStream cannot take
        ' it and ToBitmap rejects it.
        Return drawingImage
    End Function

    ''' <summary>
    ''' Overlays img2 as a square icon sized 14 at the reference width (10.5 at width 16); if either
    ''' image is Nothing, img is returned unchanged.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function AddImageAtCorner(img As ImageSource, img2 As ImageSource) As ImageSource
        If img Is Nothing OrElse img2 Is Nothing Then Return img
        Dim drawingVisual = New DrawingVisual()
        Dim imageWidth As Double = img.Width

        ' Configuración relativa basada en el tamaño de la imagen
        Using drawingContext As DrawingContext = drawingVisual.RenderOpen()

            Dim scaleIconImg2BaseNumber As Double = 14
            Dim imageBaseWidthForCalc As Double = 32

            Dim scaleIconImg2 As Double = CalculateRelativeSize(imageWidth, imageBaseWidthForCalc, scaleIconImg2BaseNumber)

            ' Dibuja la imagen escalada
            drawingContext.DrawImage(img, New Rect(New Size(imageWidth, imageWidth))) ' Dibuja en (0,0) con el tamaño calculado

            'RECT SIZE
            Dim iconSize = New Size(scaleIconImg2, scaleIconImg2)
            ' The icon's top is Height minus its size and its left is width minus its size, so its
            ' bottom-right corner meets the image's.
            Dim posY As Double = img.Height - scaleIconImg2

            'RECT POS
            Dim pos = New Point(imageWidth - scaleIconImg2, posY)

            drawingContext.DrawImage(img2, New Rect(pos, iconSize))
        End Using

        ' Convierte el DrawingVisual a DrawingImage
        Dim drawingImage = New DrawingImage(drawingVisual.Drawing)
        Return drawingImage
    End Function

    ''' <summary>
    ''' Scales a value meant for a 32-wide image by relativeNumber / base × width × (2 − width /
    ''' base), with the factor rounded to two decimals; the exact base width returns the value as
    ''' is. The result peaks at the base width: for 14, width 16 gives factor 1.5 and 14 / 32 × 16 ×
    ''' 1.5 = 10.5, and width 48 gives factor 0.5 and also 10.5.
    ''' </summary>
    Private Function CalculateRelativeSize(imageWidth As Double, imageBaseWidthForCalc As Double, relativeNumber As Double) As Double
        If imageWidth <> imageBaseWidthForCalc Then
            Dim proportion = Math.Round(2 - (imageWidth / imageBaseWidthForCalc), 2)
            Return relativeNumber / imageBaseWidthForCalc * imageWidth * proportion
        Else
            Return relativeNumber
        End If
    End Function

End Module
