' Loads geotagged JPEG photos and GPX tracks into the form's shared lists, then draws them on the
' map pictures as markers and pop-up thumbnails. Photos enter through the folder menu or startup
' arguments and go through getJpegFileData, which fills pictureFileList and pictureFileNum, fits
' ScrData(index).ScrView around every loaded photo and redraws. showMultiThumbnail builds one
' PictureBox and Label pair per entry in NearP on picMap(PrintPictureThumbsIndex), placing each
' with setThumbnailPosition. picThumbsClear must run before the thumbnail arrays are rebuilt or
' the photo list is emptied, because it detaches handlers and disposes the controls and their
' cloned images.
Partial Public Class Form1

#Region "写真"
    Private Sub mnuPicFolder_Click(sender As System.Object, e As System.EventArgs) Handles mnuPicFolder.Click
        'フォルダ選択ダイヤログを表示
        Dim fbDlg As New FolderBrowserDialog
        '上部に表示する説明テキストを指定する
        fbDlg.Description = "フォルダを指定してください。"
        'ルートフォルダを指定する
        'デフォルトでDesktop
        fbDlg.RootFolder = Environment.SpecialFolder.Desktop
        '新しいフォルダを作成するボタンを表示しない
        'デフォルトでTrue
        fbDlg.ShowNewFolderButton = False
        '最初に選択するフォルダを指定する
        'RootFolder以下にあるフォルダである必要がある
        If SelectedFolder = "" Then
            ' The dialog starts in the user's Pictures folder on first use; later it reopens at
            ' the last chosen folder.
            fbDlg.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        Else
            fbDlg.SelectedPath = SelectedFolder
        End If
        'ダイアログを表示する
        If fbDlg.ShowDialog(Me) = DialogResult.OK Then
            SelectedFolder = fbDlg.SelectedPath
            '選択されたフォルダのファイル一覧
            Dim files() As String = IO.Directory.GetFiles( _
                SelectedFolder, "*", IO.SearchOption.TopDirectoryOnly)

            ' Every file in the folder, not its subfolders, is passed on; getJpegFileData filters
            ' by extension and GPS data, and index 0 picks which screen's view is refitted.
            getJpegFileData(files, 0)
        End If
    End Sub
    ''' <summary>
    ''' 読み込んだ写真データを初期化して、データを削除
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuPicDataClear_Click(sender As System.Object, e As System.EventArgs) Handles mnuPicDataClear.Click
        ' With no photos loaded there is nothing to dispose, so the user is only warned.
        If pictureFileNum = 0 Then
            MsgBox("写真画像がありません。", MsgBoxStyle.Exclamation, AppTitle)
            Exit Sub
        End If

        If MsgBox("取得している写真画像情報をクリアします。", MsgBoxStyle.YesNo, AppTitle) = MsgBoxResult.No Then Exit Sub
        ' The thumbnails are removed first because their images were cloned from the ThumbsBMP
        ' bitmaps disposed just below.
        picThumbsClear()

        For i As Integer = 0 To pictureFileNum - 1
            pictureFileList(i).ThumbsBMP.Dispose()
        Next
        ' This leaves a single empty slot; pictureFileNum, not the array length, says how many
        ' entries are valid.
        ReDim pictureFileList(0)
        pictureFileNum = 0

        printAllMaps()
    End Sub

    ''' <summary>
    ''' 写真情報を表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuPictureInfo_Click(sender As System.Object, e As System.EventArgs) Handles mnuPictureInfo.Click
        Dim frm As New frmPictureInformation
        ' The count is passed with the array because the array holds spare slots beyond
        ' pictureFileNum.
        frm.ShowDialog(Me, pictureFileNum, pictureFileList)
        frm.Dispose()
    End Sub

#End Region
    ''' <summary>
    ''' コマンドラインからすでに存在するフォルダ、ドロップされる場合がある。起動時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        'コマンドライン取得
        Dim cmds() As String = Environment.GetCommandLineArgs()

        'デバック環境では１個目はアプリケーション名がのっている
        If cmds.Length > 1 Then
            'データをシフトする
            For i As Integer = 1 To cmds.Length - 1
                ' Element 0 is the executable path, so every argument moves down one place and the
                ' last slot is dropped; for example {"app.exe", "C:\photos"} becomes
                ' {"C:\photos"}.
                cmds(i - 1) = cmds(i)
            Next
            ReDim Preserve cmds(cmds.Length - 2)

            sortDragDropFiles(cmds, 0)
        End If
    End Sub

#Region "サムネイル処理 pictureThumbs"
    ''' <summary>
    ''' サムネイルをすべて削除
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub picThumbsClear()
        ' picThumbnailBox is set to Nothing at the end of this method, so a second call with
        ' nothing shown returns here.
        If picThumbnailBox Is Nothing Then Exit Sub
        ' The controls are found by the fixed names given in showMultiThumbnail, so they must be
        ' taken from the same map that PrintPictureThumbsIndex pointed at when they were added.
        picMap(PrintPictureThumbsIndex).Controls.RemoveByKey("picThumbnailBox")
        picMap(PrintPictureThumbsIndex).Controls.RemoveByKey("lblThumbnailBox")

        picMap(PrintPictureThumbsIndex).Refresh()

        For Each lbl As Label In lblThumbnailTitle
            If lbl IsNot Nothing Then
                RemoveHandler lbl.Click, AddressOf picThumbnail_click
                RemoveHandler lbl.MouseMove, AddressOf picThumbnail_Mousemove
                lbl.Dispose()
            End If
        Next
        ReDim lblThumbnailTitle(0)
        For Each cd As PictureBox In picThumbnailBox
            If cd IsNot Nothing Then
                RemoveHandler cd.Click, AddressOf picThumbnail_click
                RemoveHandler cd.MouseMove, AddressOf picThumbnail_Mousemove

                ' Each box holds its own clone from showThumbnail, so disposing it leaves the
                ' stored ThumbsBMP intact.
                cd.Image.Dispose()
                cd.Image = Nothing
                cd.Dispose()
            End If
        Next

        ReDim picThumbnailBox(0)

        picThumbnailBox = Nothing
    End Sub

    ''' <summary>
    ''' サムネイル写真にマウスが接触した場合
    ''' 前面に出す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub picThumbnail_Mousemove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        Dim n As Integer
        ' Tag holds the pair's position in the thumbnail arrays, so the box and its label are
        ' raised together whichever of them was touched.
        n = sender.tag
        picThumbnailBox(n).BringToFront()
        lblThumbnailTitle(n).BringToFront()
        picMap(PrintPictureThumbsIndex).Refresh()
    End Sub

    ''' <summary>
    ''' サムネイル写真がクリックされた場合
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub picThumbnail_click(sender As System.Object, e As System.EventArgs)
        ' The tag is a position within NearP, not an index into pictureFileList.
        showPictureForm(NearP, sender.tag)
    End Sub

    ''' <summary>
    ''' サムネイル写真を出す
    ''' </summary>
    ''' <param name="MousePos">基準となるマウス位置</param>
    ''' <param name="index">マップ番号</param>
    ''' <remarks></remarks>
    Private Sub showMultiThumbnail(ByVal MousePos As Point, ByVal index As Integer)
        '近い人 NearP

        Dim Aim As Integer
        Dim i As Integer
        Dim j As Integer
        Dim PicDistance As Single

        Aim = NearP.Length
        ' At most ThumbPrintMax thumbnails are shown, taken from the start of NearP.
        If ThumbPrintMax < Aim Then Aim = ThumbPrintMax

        picThumbsClear()


        PrintPictureThumbsIndex = index
        ' picThumbsClear has just set picThumbnailBox to Nothing, so this creates fresh arrays of
        ' Aim elements.
        ReDim Preserve picThumbnailBox(Aim - 1)
        ReDim Preserve lblThumbnailTitle(Aim - 1)

        For i = 0 To Aim - 1
            picThumbnailBox(i) = New PictureBox
            lblThumbnailTitle(i) = New Label

            With picThumbnailBox(i)
                .Name = "picThumbnailBox"
                .BorderStyle = BorderStyle.FixedSingle
                .Tag = i
                If Aim > 0 Then
                    AddHandler .Click, AddressOf picThumbnail_click
                    AddHandler .MouseMove, AddressOf picThumbnail_Mousemove
                End If
            End With
            With lblThumbnailTitle(i)
                .Name = "lblThumbnailBox"
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = Color.FromArgb(230, 255, 230)
                .AutoSize = False
                .Tag = i
                .TextAlign = ContentAlignment.MiddleCenter
                If Aim > 0 Then
                    AddHandler .Click, AddressOf picThumbnail_click
                    AddHandler .MouseMove, AddressOf picThumbnail_Mousemove
                End If
            End With
            ' Each pair is sized and placed around its photo's screen position before it joins the
            ' map's controls.
            showThumbnail(pictureFileList(NearP(i)), picThumbnailBox(i), lblThumbnailTitle(i))
        Next

        For i = 0 To Aim - 1
            For j = i + 1 To Aim - 1
                PicDistance = Distance(lblThumbnailTitle(i).Location, lblThumbnailTitle(j).Location)
                ' When two labels lie closer than twice a label's height, the later one is placed
                ' again with ratio 1.5, farther out and at a larger angle, to reduce overlap.
                If PicDistance < lblThumbnailTitle(0).Height * 2 Then
                    setThumbnailPosition(pictureFileList(NearP(j)).ScreenPosition, picThumbnailBox(j), lblThumbnailTitle(j), pictureFileList(NearP(j)).Exif.Direction, 1.5)
                End If
            Next
        Next

        ' The boxes are added before the labels; the z-order is set again by the loop below.
        picMap(PrintPictureThumbsIndex).Controls.AddRange(picThumbnailBox)
        picMap(PrintPictureThumbsIndex).Controls.AddRange(lblThumbnailTitle)

        ' The label Top values are collected so the pairs can be raised in the order
        ' clsSortingSearch reports for them, the last one raised ending up in front.
        Dim sort As New clsSortingSearch(VariantType.Integer)
        For i = 0 To Aim - 1
            sort.Add(lblThumbnailTitle(i).Top)
        Next
        sort.AddEnd()
        For i = 0 To Aim - 1
            j = sort.DataPosition(i)
            picThumbnailBox(j).BringToFront()
            lblThumbnailTitle(j).BringToFront()
            picThumbnailBox(j).Refresh()
            lblThumbnailTitle(j).Refresh()
        Next
        picMap(PrintPictureThumbsIndex).Refresh()
    End Sub

    ''' <summary>
    ''' 写真のサムネイル表示
    ''' </summary>
    ''' <param name="printFile">印刷写真データ</param>
    ''' <param name="picBox">PictureBoxオブジェクト</param>
    ''' <param name="picLabel"></param>
    ''' <remarks></remarks>
    Private Sub showThumbnail( _
    ByRef printFile As PictureFileListInfo, _
    ByRef picBox As PictureBox, _
    ByRef picLabel As Label)

        With printFile
            ' A clone is rotated and given to the PictureBox, so the stored thumbnail keeps its
            ' original orientation for later displays.
            Dim bm As Bitmap = DirectCast( _
            .ThumbsBMP.Clone(), Bitmap)

            'サムネイルを回転
            Select Case .rotation
                Case 0
                    'なし
                Case 1
                    ' rotation counts clockwise quarter turns, as set from the EXIF orientation in
                    ' getJpegFileData.
                    bm.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 2
                    bm.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 3
                    bm.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select

            With picBox
                .Width = bm.Width
                .Height = bm.Height
                .BorderStyle = BorderStyle.FixedSingle
                .Image = bm
            End With
            With picLabel
                ' The label is made as wide as the image so the two stack as a single block.
                .Text = printFile.Exif.time.ToString() + " 撮影"
                .Width = picBox.Width
                .BorderStyle = BorderStyle.FixedSingle
            End With
            Dim rotate As Single = printFile.Exif.Direction '回転角度
            ' Ratio 1 puts the thumbnail at its normal distance from the marker;
            ' showMultiThumbnail uses 1.5 when two labels lie too close together.
            setThumbnailPosition(printFile.ScreenPosition, picBox, picLabel, rotate, 1)
            picLabel.Visible = True
            picBox.Visible = True

        End With


    End Sub

    ''' <summary>
    ''' サムネイルの位置をセット
    ''' </summary>
    ''' <param name="centerP"></param>
    ''' <param name="pic"></param>
    ''' <param name="lbl"></param>
    ''' <param name="rotate"></param>
    ''' <param name="rratio"></param>
    ''' <remarks></remarks>
    Private Sub setThumbnailPosition( _
    ByVal centerP As Point, _
    ByRef pic As PictureBox, _
    ByRef lbl As Label, _
    ByVal rotate As Single, _
    ByVal rratio As Single)

        Dim picOrginTop As Integer 'タイトルラベルの下に表示剃るための補正値
        ' The box and its label are treated as one block whose height is the sum of both.
        picOrginTop = pic.Height + lbl.Height

        Dim radius As Integer '回転半径
        Dim temppos As Point

        ' radius is half the block's diagonal times rratio; for a 160x120 image under a 20-pixel
        ' label, sqrt(160²+140²)/2 ≈ 106, or about 159 at ratio 1.5.
        radius = Math.Sqrt(pic.Width ^ 2 + picOrginTop ^ 2) / 2 * rratio

        ' -9999 means the photo has no direction; the block is then set at 45 degrees (67.5 at
        ' ratio 1.5) and the radius scaling is undone, so the ratio changes only the angle.
        If rotate = -9999 Then
            rotate = 45 * rratio
            radius = radius / rratio
        End If

        ' The offset starts straight up from the marker, clear of the marker by picMarkerSize, and
        ' is then turned by the photo direction.
        temppos = New Point(0, -radius - picMarkerSize)

        temppos = spatial.Trans2D(temppos, rotate)
        temppos.Offset(centerP)
        'タイトルラベル位置補正
        temppos.Offset((-pic.Width) / 2, (-picOrginTop) / 2)
        pic.Left = temppos.X
        ' The image sits directly under the label, moved up one pixel so the two borders overlap.
        pic.Top = temppos.Y + lbl.Height - 1
        lbl.Top = temppos.Y

        lbl.Left = temppos.X
    End Sub

    ''' <summary>
    ''' Returns the indices of visible photos whose marker lies within picMarkerSize pixels of the
    ''' mouse, or Nothing when none is that close, including when no photos are loaded.
    ''' </summary>
    Private Function getNearestPicPoint(ByVal MousePos As Point) As Integer()
        Dim marker As Single = picMarkerSize
        Dim i As Integer
        Dim n As Integer = 0
        Dim P As Single
        Dim ary() As Integer
        ReDim ary(pictureFileNum - 1)

        For i = 0 To pictureFileNum - 1
            With pictureFileList(i)
                If .Visible Then
                    P = Distance(.ScreenPosition, MousePos)
                    If P < marker Then
                        ary(n) = i
                        n += 1
                    End If
                End If
            End With
        Next
        If n = 0 Then Return Nothing
        ' The array was sized for every photo and is trimmed to the n matches.
        ReDim Preserve ary(n - 1)
        Return ary
    End Function

    Private Sub printMarker(ByRef g As Graphics, ByRef picfile As PictureFileListInfo)
        Dim brash As New SolidBrush(Color.Red)
        Dim brash2 As New SolidBrush(Color.LightPink)
        Dim p1 As New Pen(Color.Black)
        Dim MarkerPoint As Point
        MarkerPoint = picfile.ScreenPosition

        ' A photo with a direction gets the DirMarker outline turned to that bearing; one without
        ' (-9999) gets a plain circle.
        If picfile.Exif.Direction <> -9999 Then
            Dim pos(DirMarker.Length - 1) As Point '座標配列
            Dim i As Integer
            Dim temppos As Point
            For i = 0 To DirMarker.Length - 1
                temppos = Trans2D(DirMarker(i), picfile.Exif.Direction)
                'ここでマーカー回転
                temppos.X = temppos.X * picMarkerSize / 100
                ' DirMarker coordinates are scaled so that 100 units equal picMarkerSize pixels.
                temppos.Y = temppos.Y * picMarkerSize / 100
                pos(i) = MarkerPoint
                pos(i).Offset(temppos)
            Next

            g.FillPolygon(brash, pos)
            g.DrawPolygon(p1, pos)

        Else
            Dim marker2 As Integer
            ' The circle's radius is 65% of picMarkerSize; with a marker size of 20 it becomes a
            ' 26-pixel circle centred on the photo position.
            marker2 = picMarkerSize * 0.65
            MarkerPoint.Offset(-marker2, -marker2)
            g.FillEllipse(brash2, MarkerPoint.X, MarkerPoint.Y, marker2 * 2, marker2 * 2)
            g.DrawEllipse(p1, MarkerPoint.X, MarkerPoint.Y, marker2 * 2, marker2 * 2)
        End If


        brash2.Dispose()
        brash.Dispose()
        p1.Dispose()
    End Sub

#End Region

    Private Sub getGPXFileData(ByVal files As ArrayList)
        Dim GPXClass As New clsGPX
        Dim GpxFileDatas() As kjmap_DrawData_Info
        Dim i As Integer
        Dim num As Integer = 0

        Cursor.Current = Cursors.WaitCursor

        For i = 0 To files.Count - 1
            ' Only files that clsGPX reports as read are added, each under its file name without
            ' the folder.
            If GPXClass.Get_GPXFile(files.Item(i), GpxFileDatas) Then
                Dim myData As DrawData_Info

                myData.Data = GpxFileDatas
                myData.Visible = True
                myData.FileName = IO.Path.GetFileName(files.Item(i))
                DrawDataArrayList.Add(myData)

                num += 1
            End If
        Next
        printAllMaps()

        Cursor.Current = Cursors.Default
        ' The message compares the number of files offered with the number actually loaded.
        Dim msg As String = "処理したGPXファイル数:" & files.Count.ToString & vbCrLf
        msg &= "読み込めたGPXファイル数:" & num.ToString & vbCrLf

        MsgBox(msg, MsgBoxStyle.OkOnly, AppTitle)
    End Sub

    ''' <summary>
    ''' JPEG画像データから画像情報を得る
    ''' </summary>
    ''' <param name="fileNameList">ファイル名</param>
    ''' <remarks></remarks>
    Private Sub getJpegFileData(ByVal fileNameList() As String, ByVal index As Integer)


        Cursor.Current = Cursors.WaitCursor
        'データをロード

        ReDim Preserve pictureFileList(pictureFileNum + fileNameList.Length)

        Dim w As Integer = 0

        Dim data As String

        With ProgressBar
            .Top = 0
            .Left = 0
            .Minimum = 0
            .Maximum = fileNameList.Length
            .Visible = True
        End With
        ' The progress bar is hosted at the front of the status strip for the load and removed at
        ' index 0 afterwards.
        StatusStrip1.Items.Insert(0, New ToolStripControlHost(ProgressBar))
        Me.Enabled = False

        For i As Integer = 0 To fileNameList.Length - 1
            ProgressBar.Value = i
            ' The form stays disabled, but messages are pumped on every second file so the window
            ' and progress bar keep painting.
            If i Mod 2 = 0 Then Application.DoEvents()

            data = UCase(IO.Path.GetExtension(fileNameList(i)))
            If data = ".JPG" Or data = ".JPEG" Then
                Dim exifProperty As strExifProperty
                ' The slot at pictureFileNum + w is used for each JPEG, but w only advances when
                ' GPS data is found, so a file without it is overwritten by the next one.
                exifProperty = getExifProperty(fileNameList(i), pictureFileList(pictureFileNum + w).ThumbsBMP)

                If exifProperty.GPSflag Then

                    With pictureFileList(pictureFileNum + w)

                        .filename = fileNameList(i)
                        .Exif = exifProperty
                        .MapPos = Get_Converted_XY(.Exif.LatLon.toPointF(), MapData.Map)

                        '写真を回転
                        Select Case .Exif.Orientation
                            ' EXIF orientations 1–8 map to clockwise quarter turns; the mirrored
                            ' values share the turn of their unmirrored pair, and other values
                            ' leave rotation unchanged.
                            Case 1, 2
                                .rotation = 0
                            Case 3, 4
                                .rotation = 2
                            Case 5, 6
                                .rotation = 1
                            Case 7, 8
                                .rotation = 3
                        End Select
                    End With
                    w += 1
                End If
            End If

        Next
        Me.Enabled = True


        ProgressBar.Visible = False
        StatusStrip1.Items.RemoveAt(0)

        ' If nothing usable was found the view and count stay as they were.
        If w = 0 Then
            Cursor.Current = Cursors.Default
            MsgBox("位置情報付きの画像ファイルは見つかりませんでした。", MsgBoxStyle.Exclamation, AppTitle)
            Exit Sub
        Else
            Dim msg2 As String = "処理したJPEG/JPGファイル数:" & fileNameList.Length.ToString & vbCrLf
            msg2 &= "読み込んだ位置情報付きの画像ファイル数:" & w.ToString & vbCrLf

            MsgBox(msg2, MsgBoxStyle.OkOnly, AppTitle)
        End If

        pictureFileNum += w

        Dim minimumRect As RectangleF
        Dim nextMaxRect As RectangleF
        ' The bounding box starts as a point at the first photo and grows over every loaded photo,
        ' not only those just added.
        minimumRect = New RectangleF(pictureFileList(0).MapPos, New Size(0, 0))

        If pictureFileNum > 1 Then
            For i As Integer = 1 To pictureFileNum - 1
                minimumRect = spatial.Get_Circumscribed_Rectangle(pictureFileList(i).MapPos, minimumRect)
            Next
        End If

        '幅、高さが０の場合初期値を代入
        If minimumRect.Width = 0 And minimumRect.Height = 0 Then
            ' A box with neither width nor height, such as a single photo, becomes half the screen
            ' rectangle centred on it; on an 800x600 screen that is 400x300 shifted by -200,-150.
            minimumRect.Width = ScrData(index).ScrRectangle.Width / 2
            minimumRect.Height = ScrData(index).ScrRectangle.Height / 2

            minimumRect.Offset(-ScrData(index).ScrRectangle.Width / 4, -ScrData(index).ScrRectangle.Height / 4)
        End If
        nextMaxRect = minimumRect
        Dim dist As Single

        Do
            ' The box is measured corner to corner and then doubled, so when the loop ends it is
            ' twice the first size whose measured distance reached 0.5.
            dist = spatial.Distance_Ido_Kedo(New PointF(nextMaxRect.Left, nextMaxRect.Bottom), New PointF(nextMaxRect.Right, nextMaxRect.Top), MapData.Map)
            nextMaxRect.Width = nextMaxRect.Width * 2
            nextMaxRect.Height = nextMaxRect.Height * 2
        Loop Until dist >= 0.5

        ' Halving undoes the last doubling and centres the result on the photos; if minimumRect
        ' already measured 0.5, the view equals it.
        nextMaxRect = New RectangleF(minimumRect.X + minimumRect.Width / 2 - nextMaxRect.Width / 4, minimumRect.Y + minimumRect.Height / 2 - nextMaxRect.Height / 4, nextMaxRect.Width / 2, nextMaxRect.Height / 2)

        ScrData(index).ScrView = nextMaxRect
        picMapScreenLink(index)


        ' The view is linked to the screen before all maps are redrawn.
        printAllMaps()

        Cursor.Current = Cursors.Default
    End Sub

    Private Structure DelayMove_Info
        Dim Move As SizeF
        Dim pictureBoxINdex As Integer
    End Structure

    Private Structure csis_geocodong_Candidate_Info
        Dim latlon As strLatLon
    End Structure

    Public Enum mousePointingSituations
        down
        move
        up
        downAndMove
    End Enum


End Class
