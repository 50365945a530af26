' Converts images to and from byte arrays and writes reduced JPEG copies of bitmaps to disk. Bytes
' from ConvertImageToByteArray can be read back by GetImageFromByteArray. ShrinkImage takes a file
' path or a loaded Bitmap; the path overload loads the file and hands it to the Bitmap overload,
' which disposes it. Failures are logged to the console and rethrown as a new Exception that keeps
' only the original message.
Namespace BusinessLayer

    Public Class CLS_Image

        Public Shared Function ConvertImageToByteArray(ImageToConvert As System.Drawing.Image, Optional FormatOfImage As System.Drawing.Imaging.ImageFormat = Nothing) As Byte()
            Dim Resultado As Byte() = Nothing
            Try
                Using ms As New IO.MemoryStream()
                    ' Without a format (the callers that store menu and button images) the image is kept as PNG.
                    ImageToConvert.Save(ms, If(FormatOfImage, System.Drawing.Imaging.ImageFormat.Png))
                    ' ToArray copies the whole buffer whatever the stream position is, so no
                    ' rewind is needed after Save.
                    Resultado = ms.ToArray()
                End Using
            Catch ex As Exception
                Dim msg As String = String.Format("Ocurrió el siguiente error al convertir la imagen: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return Resultado
        End Function

        Public Shared Function GetImageFromByteArray(ByteArray As Byte()) As System.Drawing.Image
            If ByteArray IsNot Nothing Then
                ' The MemoryStream is not disposed because an Image read from a stream needs that
                ' stream for as long as the image lives; an empty or non-image array makes
                ' FromStream throw.
                Return Image.FromStream(New System.IO.MemoryStream(ByteArray))
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function ShrinkImage(SourceImageFileFullPath As String, TargetImageFileFullPath As String, DesiredWidth As Integer, DesiredHeight As Integer) As Boolean
            ' A Bitmap loaded from a path keeps the file open until it is disposed; the overload
            ' below disposes it right after copying, which frees the source file before the JPEG
            ' is written.
            Return ShrinkImage(New System.Drawing.Bitmap(SourceImageFileFullPath), TargetImageFileFullPath, DesiredWidth, DesiredHeight)
        End Function

        Public Shared Function ShrinkImage(SourceImage As System.Drawing.Bitmap, TargetImageFileFullPath As String, DesiredWidth As Integer, DesiredHeight As Integer) As Boolean
            Try
                ' Drawing the source into a same-size bitmap lets the source be disposed at once,
                ' so the rest works on the copy and the caller's Bitmap is unusable afterwards.
                Dim ImageUpdated As New System.Drawing.Bitmap(SourceImage.Width, SourceImage.Height)
                Dim Graphic As System.Drawing.Graphics = Graphics.FromImage(ImageUpdated)
                Graphic.DrawImage(SourceImage, 0, 0, ImageUpdated.Width, ImageUpdated.Height)
                Graphic.Dispose()

                SourceImage.Dispose()

                ' One factor scales both sides, keeping the aspect ratio: IsHeigh scales by width
                ' and IsWidth by height; landscape or square images start on width, portrait ones
                ' on height.
                Dim IsHeigh As Boolean = True
                Dim IsWidth As Boolean = False

                If ImageUpdated.Height > ImageUpdated.Width Then
                    IsHeigh = False
                    IsWidth = True
                End If
                ' An image narrower than DesiredWidth is never scaled by width, and is scaled by
                ' height only if taller than DesiredHeight: 300x200 toward 400x300 keeps resize at
                ' 1.
                If ImageUpdated.Width < DesiredWidth Then
                    IsHeigh = False
                    If ImageUpdated.Height > DesiredHeight Then
                        IsWidth = True
                    End If
                End If

                Dim resize = 1.0F

                If ImageUpdated.Width > 0 Then
                    If IsHeigh Then
                        ' / on two Integers yields a Double, so 400/800 gives 0.5 rather than 0;
                        ' 800x600 toward 400x300 becomes 400x300, and portrait 600x800 scales by
                        ' 300/800 = 0.375 to 225x300.
                        resize = DesiredWidth / ImageUpdated.Width
                    End If
                End If

                If ImageUpdated.Height > 0 Then
                    If IsWidth Then
                        resize = DesiredHeight / ImageUpdated.Height
                    End If
                End If

                ' Converting the Single products to Integer rounds to the nearest pixel, with ties
                ' going to even.
                Dim newImage As New System.Drawing.Bitmap(CType(ImageUpdated.Width * resize, Integer),
                                              CType(ImageUpdated.Height * resize, Integer))
                Graphic = System.Drawing.Graphics.FromImage(newImage)
                Graphic.DrawImage(ImageUpdated, 0, 0, newImage.Width, newImage.Height)
                ImageUpdated.Dispose()

                Dim ImgParameters As New System.Drawing.Imaging.EncoderParameters(1)
                ImgParameters.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 80)

                Dim jgpEncoder As System.Drawing.Imaging.ImageCodecInfo = Nothing
                Dim Encoders() As System.Drawing.Imaging.ImageCodecInfo = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()

                ' The first installed codec whose MIME type is image/jpeg is used, together with
                ' quality 80.
                For i As Integer = 0 To Encoders.Length - 1
                    If Encoders(i).MimeType = "image/jpeg" Then
                        jgpEncoder = Encoders(i)
                        Exit For
                    End If
                Next

                newImage.Save(TargetImageFileFullPath, jgpEncoder, ImgParameters)

                Dim FinalImage As New System.Drawing.Bitmap(TargetImageFileFullPath)
                Dim FinalGraphic As New System.Drawing.Bitmap(FinalImage.Width, FinalImage.Height)
                Dim GraphicFinal As System.Drawing.Graphics = Graphics.FromImage(FinalGraphic)

                GraphicFinal.DrawImage(FinalImage, 0, 0, FinalGraphic.Width, FinalGraphic.Height)
                GraphicFinal.Dispose()
                FinalGraphic.Dispose()
                FinalImage.Dispose()
                Graphic.Dispose()
                newImage.Dispose()

                ' True is the only value returned; a failure throws instead of returning False.
                Return True
            Catch ex As Exception
                Dim msg As String = String.Format("Ocurrió el siguiente error al intentar reducir el tamaño de la imagen: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

    End Class

End Namespace
