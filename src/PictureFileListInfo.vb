''' <summary>
''' Holds one image's path, rotation, screen and map positions, Exif data and thumbnail.
''' </summary>
Public Structure PictureFileListInfo
    Dim filename As String      ' 画像ファイルのフルパス

    Dim rotation As Integer 'Exifの情報を元に画像を回転させる
    Dim ScreenPosition As Point
    Dim Visible As Boolean

    Dim Exif As strExifProperty
    Dim MapPos As PointF

    Dim ThumbsBMP As Bitmap '縮小画像
End Structure
