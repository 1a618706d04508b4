' Re-encodes a bitmap into one of the installed image formats at a given quality and writes it to
' disk. The format's own extension replaces the one on the supplied name.
Namespace EvdaLia
Public Class DaImageConverter

    Enum ImageTypes
        Bitmap
        Jpeg
        Gif
        Tiff
        Png
    End Enum

    Public Shared Sub ConvertImage(ByVal FreeBitmap As System.Drawing.Bitmap, ByVal strFileName As String, ByVal ImageType As ImageTypes, ByVal Quality As Integer)

        Try

            Dim NewBitmap As Bitmap = New Bitmap(FreeBitmap)
            Dim SaveTo As String

            Dim myEncoderParameters As Imaging.EncoderParameters
            Dim myEncoderParameter As Imaging.EncoderParameter

            Dim ImageEncoders() As System.Drawing.Imaging.ImageCodecInfo = Imaging.ImageCodecInfo.GetImageEncoders()

            myEncoderParameters = New Imaging.EncoderParameters(1)
            myEncoderParameter = New Imaging.EncoderParameter(Imaging.Encoder.Quality, Quality)
            myEncoderParameters.Param(0) = myEncoderParameter


            ' The enum value indexes the installed encoder list directly. For an extension list
            ' such as "*.BMP;*.DIB", the first entry "*.BMP" becomes ".BMP".
            SaveTo = ImageEncoders(ImageType).FilenameExtension
            SaveTo = SaveTo.Split(";"c)(0)

            SaveTo = SaveTo.Substring(1, SaveTo.Length - 1)

            Try
                ' This drops the last four characters of the name, so "pic.png" becomes "pic" plus
                ' the new extension.
                NewBitmap.Save(strFileName.Substring(0, strFileName.Length - 4) & SaveTo, ImageEncoders(ImageType), myEncoderParameters)
            Finally
                NewBitmap.Dispose()
            End Try

        Catch exc As Exception

            ' Only the message is kept, so callers lose the original exception type and stack.
            Throw New Exception(exc.Message)

        End Try
    End Sub
End Class
End Namespace
