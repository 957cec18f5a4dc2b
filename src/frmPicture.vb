''' <summary>
''' 写真を表示するウィンドウ（モードレス）
''' </summary>
Public Class frmPicture
    ' 表示する写真の最大の大きさ。縦横比を保ってこの中に収める
    Private Const PictureMaxWidth As Integer = 800
    Private Const PictureMaxHeight As Integer = 600

    ''' <summary>
    ''' 写真ファイルを読み込み、Exifの向きに回転して表示する。タイトルはファイル名と撮影日時
    ''' </summary>
    ''' <param name="owner">オーナーフォーム</param>
    ''' <param name="PictureFile">表示する写真データ</param>
    Public Overloads Sub Show(ByVal owner As IWin32Window, ByVal PictureFile As PictureFileListInfo)
        Dim bmp As Bitmap
        Try
            ' 表示中にファイルがロックされないよう、コピーを作って元の画像は閉じる
            Using fileBmp As New Bitmap(PictureFile.filename)
                bmp = New Bitmap(fileBmp)
            End Using
        Catch ex As Exception
            MsgBox("写真を開けませんでした。" & vbCrLf & PictureFile.filename, MsgBoxStyle.Exclamation)
            ' The form is disposed without being shown, so the caller must not use this instance
            ' after a failed open.
            Me.Dispose()
            Exit Sub
        End Try

        '写真を回転
        Select Case PictureFile.rotation
            ' Values 1, 2 and 3 turn the picture 90, 180 and 270 degrees clockwise; any other
            ' value leaves it as read.
            Case 0
                'なし
            Case 1
                bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 2
                bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 3
                bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select

        ' 縦横比を保って最大の大きさに合わせる
        Dim ratio As Single = Math.Min(PictureMaxWidth / bmp.Width, PictureMaxHeight / bmp.Height)
        ' The photo is turned before this, so a turned photo is sized by its new width and height.
        ' A 4000x3000 photo gives ratio 0.2 and an 800x600 client area; a 400x300 photo gives 2.
        Me.ClientSize = New Size(CInt(bmp.Width * ratio), CInt(bmp.Height * ratio))
        picPhoto.Image = bmp

        Me.Text = IO.Path.GetFileName(PictureFile.filename) & "  " & PictureFile.Exif.time.ToString() & " 撮影"
        MyBase.Show(owner)
    End Sub

    Private Sub frmPicture_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If picPhoto.Image IsNot Nothing Then
            ' The form owns the copy made in Show, so it is disposed here; the file was already
            ' released when the copy was made.
            picPhoto.Image.Dispose()
            picPhoto.Image = Nothing
        End If
    End Sub
End Class
