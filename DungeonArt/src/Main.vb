''' <summary>
''' Helpers that resize a PictureBox to fit a bitmap and then show it; Output holds a bitmap other
''' forms read.
''' </summary>
Module Main
    Public Output As Bitmap
    Sub LoadImage(ByVal PicBox As PictureBox, ByVal Bitmap As Bitmap)
        ' Clearing and refreshing first repaints the box empty before its size and picture change.
        PicBox.BackgroundImage = Nothing
        PicBox.Refresh()
        With PicBox
            .Width = Bitmap.Width
            .Height = Bitmap.Height
            .BackgroundImage = Bitmap
        End With
    End Sub
    Sub LoadMainImage(ByVal PicBox As PictureBox, ByVal Bitmap As Bitmap)
        PicBox.Image = Nothing
        PicBox.Refresh()
        With PicBox
            .Width = Bitmap.Width
            .Height = Bitmap.Height
            .Image = Bitmap
        End With
    End Sub
End Module
