''' <summary>
''' Image helpers for the icons: MainForm's calls reach this module before
''' System.Drawing.ImageConverter.
''' </summary>
Module ImageConverter

    ''' <summary>
    ''' The image that the bytes hold, whatever the format named: the decoder reads the kind from
    ''' the bytes. The stream stays open, as the image reads from it for as long as it lives.
    ''' </summary>
    Public Function byteArrayToImage(ByVal byteArrayIn As Byte(), ByVal format As Imaging.ImageFormat) As Image
        Return Image.FromStream(New MemoryStream(byteArrayIn))
    End Function

    ''' <summary>
    ''' A new image of exactly imagesize with the original drawn to fill it, or, with
    ''' preserveAspectRatio, the largest size within imagesize that keeps the original's proportions.
    ''' </summary>
    Public Function ResizeImage(ByVal image As Image, ByVal imagesize As Size, ByVal preserveAspectRatio As Boolean) As Image
        Dim newSize As Size = imagesize
        If preserveAspectRatio Then
            Dim ratio As Double = Math.Min(imagesize.Width / image.Width, imagesize.Height / image.Height)
            newSize = New Size(CInt(image.Width * ratio), CInt(image.Height * ratio))
        End If
        Dim newImage As New Bitmap(newSize.Width, newSize.Height)
        Using g As Graphics = Graphics.FromImage(newImage)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(image, New Rectangle(Point.Empty, newSize))
        End Using
        Return newImage
    End Function

End Module
