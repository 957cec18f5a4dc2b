' Runs the four map panes: mouse handling, tile rendering and view linking. A mouse state machine
' (mousePointingSituation: up, down, downAndMove) turns a press into either a click (altitude
' lookup, thumbnail lock) or a drag-pan. A drag-pan ends in a gliding pan driven by
' DelayMovePrintTime; while its Tag is "ON", mouse moves are ignored. Each PictureBox's Tag holds
' its pane index 0–3, which selects its ScrData, Timer and combos: n for the historical layer and
' n+4 for the background. printMap composes every pane image and starts the pane's Timer when
' tiles are still missing, and picMapScreenLink copies one pane's view to the others after each
' pan or zoom.
Partial Public Class Form1

    '***************************************************************************private宣言


    '***************************************************************************Event

    Private Sub picMap_GotFocus(sender As Object, e As System.EventArgs)
        ' The pane index comes from the late-bound Tag, so the tab page follows the pane that got
        ' focus.
        Dim n As Integer = sender.tag
        TabControl.SelectedIndex = n
    End Sub


    ''' <summary>
    ''' The crosshair from mouseCursorSet is drawn on the control surface, not into Image, so
    ''' refreshing every visible pane erases it when the mouse leaves.
    ''' </summary>
    Private Sub picMap_MouseLeave(sender As Object, e As System.EventArgs)
        For n As Integer = 0 To 3
            If picMap(n).Visible Then
                picMap(n).Refresh()
            End If
        Next
        MouseInFlag = False
    End Sub

    Private Sub picMap_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        ' A new press cancels any glide still running and clears the "ON" flag, so MouseMove
        ' processing resumes at once.
        DelayMovePrintTime.Tag = ""
        DelayMovePrintTime.Stop()
        ' Only the left button starts the state machine; a right press leaves the state at up, so
        ' MouseUp goes straight to the context-menu branch.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            mousePointingSituation = mousePointingSituations.down
            ' This position both tells a real drag from a click and serves as the drag origin
            ' passed to DragPicture.
            mouseDownPosition = e.Location
        End If
    End Sub
    ''' <summary>
    ''' Draws the same lat/lon as a crosshair on every visible pane by converting it to map
    ''' coordinates, then to each pane's screen pixels. Refresh first wipes the previous crosshair,
    ''' and the cross lasts only until the next repaint.
    ''' </summary>
    Private Sub mouseCursorSet(latlon As strLatLon)
        MouseLatLon = latlon
        For n As Integer = 0 To 3
            If picMap(n).Visible Then
                Dim sp As PointF = ScrData(n).getSxSy(Get_Converted_XY(latlon.toPointF, MapData.Map))
                Dim MapSize As New Rectangle(0, 0, picMap(n).Width, picMap(n).Height)
                ' Only panes where the point falls inside the client area are redrawn.
                If Check_PointInBox(sp.X, sp.Y, 0, MapSize) Then

                    picMap(n).Refresh()
                    Dim gr As Graphics = picMap(n).CreateGraphics()
                    Dim pen As New Pen(Color.Black, 2)
                    ' A 20-pixel cross with a 2-pixel pen: for sp=(100,50) the lines run
                    ' (90,50)-(110,50) and (100,40)-(100,60).
                    gr.DrawLine(pen, sp.X - 10, sp.Y, sp.X + 10, sp.Y)
                    gr.DrawLine(pen, sp.X, sp.Y - 10, sp.X, sp.Y + 10)
                    pen.Dispose()
                    gr.Dispose()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Dispatches on the mouse state: hovering updates the readouts and thumbnails, and a held
    ''' button begins or continues a drag of the cached image.
    ''' </summary>
    Private Sub picMap_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        ' Static locals persist between calls and are shared by all four panes. FileNums keeps the
        ' comma-joined file numbers whose thumbnails are shown, and PictureBoxCenterPoint keeps
        ' the last drag position.
        Static FileNums As String = ""
        Static PictureBoxCenterPoint As Point
        Dim n As Integer

        ' During the glide, mouse moves are dropped so they cannot disturb the view being shifted.
        If DelayMovePrintTime.Tag = "ON" Then Exit Sub '//遅延拡大表示処理中なら

        n = sender.tag

        Select Case mousePointingSituation
            Case mousePointingSituations.up
                ' Focus moves to the hovered pane.
                picMap(n).Select()
                ' Pixel to map coordinates, then to lat/lon: the reverse of the path used in
                ' mouseCursorSet.
                Dim sp As PointF = ScrData(n).getSRXY(e.Location)
                Dim latlon As New strLatLon(Get_Reverse_XY(sp, MapData.Map))

                If mnuMapInformationVisible.Checked Then
                    MapInformationPrint(latlon)
                Else
                    picMapInformationa(0).Visible = False
                End If

                MouseInFlag = True
                If mnuCrossCursorVisible.Checked Then
                    mouseCursorSet(latlon)
                End If

                toolStripLatLon.Text = "緯度:" & latlon.Latitude.ToString & " 経度:" & latlon.Longitude.ToString
                StatusStrip1.Refresh()
                ' While thumbnails are locked by a click, the lat/lon readout still updates but
                ' the nearest-photo search is skipped.
                If picLockF = True Then Exit Sub
                ' NearP holds the file numbers of photo markers near the cursor, or Nothing when
                ' none are close.
                NearP = getNearestPicPoint(e.Location)

                If NearP Is Nothing Then
                    If picThumbnailBox IsNot Nothing Then
                        picThumbsClear()
                        picMap(n).Refresh()
                    End If
                    FileNums = ""
                    selectingFileNumber = -1
                Else
                    ' The first file number is what MouseUp checks when it decides whether a click
                    ' locks the thumbnails.
                    selectingFileNumber = NearP(0)
                    ' Thumbnails are rebuilt only when the set of nearby files changes: NearP
                    ' {3,7} gives "3,7", and moving over the same markers keeps that string.
                    If FileNums <> String.Join(",", NearP) Then
                        showMultiThumbnail(e.Location, n)
                        FileNums = String.Join(",", NearP)
                    End If

                End If
            ' The first move away from the press point snapshots the pane image and switches to
            ' dragging. A press that never moves stays in down, so MouseUp treats it as a click.
            Case mousePointingSituations.down
                ' With thumbnails locked no drag can start; the state stays down, so the release
                ' counts as a click and unlocks them.
                If picLockF = True Then Exit Sub
                If e.Location.Equals(mouseDownPosition) Then Exit Select
                picMapImageOperation.getPictureImage(picMap(n))
                PictureBoxCenterPoint = e.Location
                mousePointingSituation = mousePointingSituations.downAndMove
            Case mousePointingSituations.downAndMove
                ' Repeated events at the same position are skipped. DragPicture receives both the
                ' current location and the press origin.
                If e.Location.Equals(PictureBoxCenterPoint) Then Exit Select
                picMapImageOperation.DragPicture(picMap(n), e.Location, mouseDownPosition)
                PictureBoxCenterPoint = e.Location
        End Select

    End Sub
    Private Sub picMap_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim n As Integer = sender.tag
        Select Case mousePointingSituation
            Case mousePointingSituations.downAndMove
                'ドラッグした分だけ表示範囲を動かし、そのあと遅延描写で流す
                Dim mv As Size = picMapImageOperation.Get_LastMoveSize
                ' Converts the pixel drag mv into map units as the difference between the map
                ' points of (0,0) and (mv). ScrView is offset by that amount, so the redrawn map
                ' stays where the cursor left it.
                Dim sp0 As PointF = ScrData(n).getSRXY(New Point(0, 0))
                Dim sp1 As PointF = ScrData(n).getSRXY(New Point(mv.Width, mv.Height))
                ScrData(n).ScrView.Offset(sp0.X - sp1.X, sp0.Y - sp1.Y)
                ' The drag snapshot is released before the full redraw replaces the pane image.
                picMapImageOperation.DisposeBackCanvasPictureImage()
                printMap(picMap(n), ScrData(n), True)
                picMapScreenLink(n)
                ' The glide starts at 1/20 of the drag per tick; a 200×0 pixel drag gives 10×0.
                ' Setting Tag to "ON" blocks MouseMove until the glide ends.
                DelayMovePrintData.Move = New SizeF(mv.Width / 20, mv.Height / 20)
                DelayMovePrintData.pictureBoxINdex = n
                DelayMovePrintTime.Tag = "ON"
                DelayMovePrintTime.Start()
            ' A press and release without movement counts as a click: it looks up the ground
            ' altitude synchronously, then toggles the thumbnail lock.
            Case mousePointingSituations.down
                'クリックした地点の標高
                txtAltitude.Text = getGSIaltitude(New strLatLon(Get_Reverse_XY(ScrData(n).getSRXY(e.Location), MapData.Map)))
                '写真マーカーのクリックでサムネイルを固定し、次のクリックで解除して消す
                If picLockF Then
                    picLockF = False
                    selectingFileNumber = -1
                    picThumbsClear()
                Else
                    ' A click locks only when hovering had found a photo; otherwise the lock stays
                    ' off.
                    picLockF = (selectingFileNumber <> -1)
                End If
        End Select
        ' The state is reset for every button, so the next move is handled as hovering.
        mousePointingSituation = mousePointingSituations.up

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Set before get_Distance_Between_Mark is called, because that function measures on
            ' the pane chosen by TabControl.SelectedIndex.
            TabControl.SelectedIndex = n
            ClickLatLon = New strLatLon(Get_Reverse_XY(ScrData(n).getSRXY(e.Location), MapData.Map))
            '近くの目印（10ピクセル以内）
            Dim dist() As Integer = get_Distance_Between_Mark(ClickLatLon)
            NearMark = -1
            For i As Integer = 0 To Mark_n - 1
                ' Picks the closest mark within 10 pixels: distances {15,8,4} give NearMark 2, and
                ' {15,12} leave it at -1, which disables the edit and delete items.
                If dist(i) <= 10 AndAlso (NearMark = -1 OrElse dist(i) < dist(NearMark)) Then NearMark = i
            Next
            mnuEditMark.Enabled = (NearMark <> -1)
            mnuDeleteMark.Enabled = (NearMark <> -1)
            '年代の切り替えメニュー
            For i As Integer = ContextMenuStrip1.Items.Count - 1 To 0 Step -1
                If ContextMenuStrip1.Items(i).Name.StartsWith("mnuRightButtonTimeChange") Then ContextMenuStrip1.Items(i).Dispose()
            Next
            For Each kind As String In {"KjMap", "Back"}
                ' Two groups are rebuilt on every right-click: historical ages from combo n and
                ' background variants from combo n+4, each preceded by a separator.
                Dim cbo As ComboBoxEx = cboMapDataSetAge(If(kind = "KjMap", n, n + 4))
                ContextMenuStrip1.Items.Add(New ToolStripSeparator With {.Name = "mnuRightButtonTimeChangeSep"})
                For i As Integer = 0 To cbo.Items.Count - 1
                    ' The Name marks the group and the Tag ends in the item index (for example
                    ' "KjMap3"); the click handler reads both back. The checkmark mirrors the
                    ' combo's current selection.
                    Dim mi As New ToolStripMenuItem(cbo.Items(i).ToString) With {.Name = "mnuRightButtonTimeChange" & kind, .Tag = kind & i, .Checked = (i = cbo.SelectedIndex)}
                    AddHandler mi.Click, AddressOf mnuRightButtonTimeChange_Click
                    ContextMenuStrip1.Items.Add(mi)
                Next
            Next
            ContextMenuStrip1.Show(picMap(n), e.Location)
        End If
    End Sub

    ''' <summary>
    ''' Each tick shifts the view by the remaining glide in pixels (converted to map units),
    ''' redraws, and reduces the glide by 10%. Starting from 10×0, the width goes 9, 8.1, …; after
    ''' the 16th tick it is about 1.85, below 2, and the glide stops.
    ''' </summary>
    Private Sub DelayMovePrintTime_Tick()
        Dim sp01, spu As PointF
        Dim Z As Integer


        Z = DelayMovePrintData.pictureBoxINdex

        spu = ScrData(Z).getSRXY(New Point(DelayMovePrintData.Move.Width, DelayMovePrintData.Move.Height))
        sp01 = ScrData(Z).getSRXY(New Point(0, 0))
        ScrData(Z).ScrView.Offset(sp01.X - spu.X, sp01.Y - spu.Y)
        printMap(picMap(Z), ScrData(Z), True)

        ' printMap(…, True) may start the pane's retry timer, and it is stopped here, so during
        ' the glide only this tick redraws the pane.
        Timer(Z).Stop()

        Dim agX, agY As Single
        agX = DelayMovePrintData.Move.Width * 0.1
        agY = DelayMovePrintData.Move.Height * 0.1

        DelayMovePrintData.Move.Width = DelayMovePrintData.Move.Width - agX
        DelayMovePrintData.Move.Height = DelayMovePrintData.Move.Height - agY

        If Math.Abs(DelayMovePrintData.Move.Width + DelayMovePrintData.Move.Height) < 2 Then
            DelayMovePrintTime.Stop()
            DelayMovePrintTime.Tag = ""
            ' The other panes are linked only once, when the glide has settled.
            picMapScreenLink(Z)
        End If
    End Sub

    ''' <summary>
    ''' Queries the GSI elevation web API with the lat/lon and JSON output. The value is taken from
    ''' between the first ':' and the first ','. With the response shown below, ValueStart points
    ''' just past ':' and ValueEnd just before ',', giving "40.2" and the result "40.2m(…)". Any
    ''' exception, including a network error, returns "".
    ''' </summary>
    Private Function getGSIaltitude(latlon As strLatLon) As String
        Dim s, ElevationStr As String, ValueStart, ValueEnd, ValueLength As Integer
        Dim wc As New System.Net.WebClient()

        Dim HeightUri = "http://cyberjapandata2.gsi.go.jp/general/dem/scripts/getelevation.php?lat=" & latlon.Latitude.ToString & "&lon=" & latlon.Longitude.ToString & "&outtype=JSON"

        Try
            s = wc.DownloadString(HeightUri)
            '            "{"elevation":40.2,"hsrc":"数値地図5m標高"}"
            ValueStart = InStr(s, ":") + 1
            ' With no comma InStr gives 0, which makes the length negative; Mid then throws, and
            ' the Catch returns "".
            ValueEnd = InStr(s, ",") - 1
            ValueLength = ValueEnd - ValueStart + 1
            '第一引数string
            ElevationStr = Mid(s, ValueStart, ValueLength)
            '第二引数 ValueStartから数えてValueLengthまでの文字列
            getGSIaltitude = ElevationStr & "m(国土地理院標高API)"
        Catch ex As Exception
            getGSIaltitude = ""
        End Try
    End Function

    ''' <summary>
    ''' Only the last character of the Tag is used as the index, so "Back2" selects index 2. The
    ''' group comes from the late-bound Name, and the pane comes from TabControl.SelectedIndex, set
    ''' at the right-click.
    ''' </summary>
    Private Sub mnuRightButtonTimeChange_Click(sender As Object, e As System.EventArgs)
        Dim n As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim num As Integer = Val(Microsoft.VisualBasic.Right(n.Tag, 1))
        If sender.name = "mnuRightButtonTimeChangeKjMap" Then
            cboMapDataSetAge(TabControl.SelectedIndex).SelectedIndex() = num
        Else
            cboMapDataSetAge(TabControl.SelectedIndex + 4).SelectedIndex() = num
        End If
    End Sub

    ''' <summary>
    ''' The wheel cancels any glide first, then zooms around the cursor through
    ''' pictureBoxMouseWheel, redraws and relinks.
    ''' </summary>
    Private Sub picMap_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        DelayMovePrintTime.Stop()
        DelayMovePrintTime.Tag = ""
        Dim n As Integer = sender.tag
        picMapImageOperation.pictureBoxMouseWheel(picMap(n), e.Location, e.Delta, ScrData(n))
        printMap(picMap(n), ScrData(n), True)
        picMapScreenLink(n)
    End Sub


    '***************************************************************************function
    Private Function get_Distance_Between_Mark(ByVal P As strLatLon) As Integer()
        ' Returns the screen-pixel distance from P to each mark on the pane currently selected in
        ' TabControl. ReDim gives Mark_n+1 elements, and the caller reads only 0 to Mark_n-1.
        Dim n As Integer = TabControl.SelectedIndex, PP As Point, MP As Point, distance() As Integer
        Dim mllt As strLatLon
        PP = ScrData(n).getSxSy(Get_Converted_XY(P.toPointF, MapData.Map))
        ReDim distance(Mark_n)

        For x As Integer = 0 To Mark_n - 1
            mllt = MarkList(x).latlon
            MP = ScrData(n).getSxSy(Get_Converted_XY(mllt.toPointF, MapData.Map))
            distance(x) = get_Distance(PP, MP)
        Next
        Return (distance)
    End Function

    ''' <summary>
    ''' When linking is on, each other pane takes pane n's screen settings but gets back its own
    ''' KJTile and BackTile. All panes then show the same area with their own layers, and visible
    ''' ones are redrawn.
    ''' </summary>
    Private Sub picMapScreenLink(n As Integer)
        If mnuScreenLink.Checked = True Then
            For Z As Integer = 0 To 3
                If Z <> n Then

                    Dim backTile As TileSettingInfo
                    Dim kjTile As TileSettingInfo = ScrData(Z).KJTile
                    backTile = ScrData(Z).BackTile

                    ScrData(Z) = ScrData(n)
                    ScrData(Z).KJTile = kjTile
                    ScrData(Z).BackTile = backTile

                    If picMap(Z).Visible Then
                        printMap(picMap(Z), ScrData(Z), True)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Redraws every visible pane with its own settings and retry timers enabled.
    ''' </summary>
    Private Sub printAllMaps()
        For m As Integer = 0 To 3
            If picMap(m).Visible Then
                printMap(picMap(m), ScrData(m), True)
            End If
        Next

    End Sub
    Public Sub printMap(ByRef picMap As PictureBox, ByRef ScrData As Screen_info,
                        TImerF As Boolean, Optional ByVal YearStr As String = "")

        Dim BackR As Bitmap
        BackR = New Bitmap(picMap.Width, picMap.Height)
        ' Recomputes the scale for the current pane size before any tile or overlay uses ScrData.
        ScrData.Set_PictureBox_and_CulculateMul(picMap)
        Dim workg As Graphics
        workg = Graphics.FromImage(BackR)
        If TImerF = True Then
            Timer(CInt(picMap.Tag)).Start()
        End If
        Dim backvi As strTileMapViewInfo
        Dim kjmVi As strTileMapViewInfo
        backvi.Visible = ScrData.BackTile.Visble
        backvi.TileMapDataSet = TileMap.getTileMap_by_ID(ScrData.BackTile.TileMapID, ScrData.BackTile.TileMapIDSub)
        backvi.AlphaValue = ScrData.BackTile.AlphaValue
        backvi.TransparentF = ScrData.BackTile.TransparentF
        Dim backtileMapResult As clsTileMapService.TileMapReturnValue, kjmtileMapResult As clsTileMapService.TileMapReturnValue
        Dim p As Integer, brightness As Single, contrast As Single
        kjmVi.Visible = ScrData.KJTile.Visble
        ' The "standard" sub-ID always loads from the "gsimap" set; it matches the entry
        ' setCboSubDataset appends to every historical age list.
        If ScrData.KJTile.TileMapIDSub = "standard" Then
            kjmVi.TileMapDataSet = TileMap.getTileMap_by_ID("gsimap", ScrData.KJTile.TileMapIDSub)
        Else
            kjmVi.TileMapDataSet = TileMap.getTileMap_by_ID(ScrData.KJTile.TileMapID, ScrData.KJTile.TileMapIDSub)
        End If
        kjmVi.AlphaValue = ScrData.KJTile.AlphaValue
        kjmVi.TransparentF = ScrData.KJTile.TransparentF
        ' The contrast trackbar value 0–3 maps to a brightness/contrast pair applied to both
        ' layers: 2 gives -70 and 40. Any other value leaves both at 0.
        p = TrackBarContrast.Value
        Select Case p
            Case 0
                brightness = 0
                contrast = 0
            Case 1
                brightness = -35
                contrast = 20
            Case 2
                brightness = -70
                contrast = 40
            Case 3
                brightness = -150
                contrast = 85
        End Select
        If backvi.Visible = True Then
            backtileMapResult = TileMap.PrintTMS(workg, backvi.TileMapDataSet, backvi.TransparentF, backvi.AlphaValue, contrast, brightness, My.Settings.resolution, MapData, ScrData)
        Else
            ' A hidden layer counts as OK, so the timer logic below waits only on visible layers.
            backtileMapResult = clsTileMapService.TileMapReturnValue.OK
        End If
        If kjmVi.Visible = True Then
            kjmtileMapResult = TileMap.PrintTMS(workg, kjmVi.TileMapDataSet, kjmVi.TransparentF, kjmVi.AlphaValue, contrast, brightness, My.Settings.resolution, MapData, ScrData)
        Else
            kjmtileMapResult = clsTileMapService.TileMapReturnValue.OK
        End If
        If mnuGraphic.Checked = True Then
            DrawGraphicObject(workg, ScrData)
        End If
        If mnuMapFrameVisible.Checked = True Then
            MapFrame_Print(workg, ScrData)
        End If
        If mnuMarkVisible.Checked = True Then
            Mark_Print(workg, ScrData)
        End If
        If mnuScaleVisible.Checked = True Then
            Scale_Print(workg, ScrData)
        End If
        ' The historical layer's result picks the message and the timer action; the background
        ' result is reported only when the historical layer is hidden.
        If kjmVi.Visible = True Then
            Select Case kjmtileMapResult
                Case clsTileMapService.TileMapReturnValue.tooMany
                    workg.DrawString("今昔マップを表示するには、さらに拡大してください。", New System.Drawing.Font(My.Settings.Font, 15, FontStyle.Bold, GraphicsUnit.Pixel),
                                                 Brushes.Blue, 10, 10)
                    ' The retry timer stops only when the background layer is also complete;
                    ' otherwise it keeps running while TImerF is set.
                    If backtileMapResult = clsTileMapService.TileMapReturnValue.OK Then
                        Timer(CInt(picMap.Tag)).Stop()
                    ElseIf TImerF Then
                        Timer(CInt(picMap.Tag)).Start()
                    End If
                Case clsTileMapService.TileMapReturnValue.OK
                    If backtileMapResult = clsTileMapService.TileMapReturnValue.OK Then
                        Timer(CInt(picMap.Tag)).Stop()
                    ElseIf TImerF Then
                        Timer(CInt(picMap.Tag)).Start()
                    End If
                ' Tiles still missing: the timer keeps running so a later tick can redraw with the
                ' rest.
                Case clsTileMapService.TileMapReturnValue.shortageImage
                    If TImerF Then
                        Timer(CInt(picMap.Tag)).Start()
                    End If
                Case clsTileMapService.TileMapReturnValue.NoImage
                    workg.DrawString("画像がありません", New System.Drawing.Font(My.Settings.Font, 15, FontStyle.Bold, GraphicsUnit.Pixel),
                                                 Brushes.Blue, 10, 10)
                    If TImerF Then
                        Timer(CInt(picMap.Tag)).Start()
                    End If
            End Select
        ElseIf backvi.Visible = True Then

            Select Case backtileMapResult
                Case clsTileMapService.TileMapReturnValue.tooMany
                    workg.DrawString("背景画像を表示するには、さらに拡大してください。", New System.Drawing.Font(My.Settings.Font, 15, FontStyle.Bold, GraphicsUnit.Pixel),
                                                     Brushes.Blue, 10, 10)
                Case clsTileMapService.TileMapReturnValue.OK
                Case clsTileMapService.TileMapReturnValue.shortageImage
                    If TImerF Then
                        Timer(CInt(picMap.Tag)).Start()
                    End If
                Case clsTileMapService.TileMapReturnValue.NoImage
                    workg.DrawString("背景画像がありません", New System.Drawing.Font(My.Settings.Font, 15, FontStyle.Bold, GraphicsUnit.Pixel),
                                                     Brushes.Blue, 10, 10)
                    If TImerF Then
                        Timer(CInt(picMap.Tag)).Start()
                    End If
            End Select
        Else
            workg.DrawString("今昔マップ、背景画像ともに非表示になっています。", New System.Drawing.Font(My.Settings.Font, 15, FontStyle.Bold, GraphicsUnit.Pixel),
                                                Brushes.Red, 10, 10)
        End If
        ' The year label is drawn only when the historical layer drew fully or partly; Year_Print
        ' also checks that layer's visibility itself.
        If (kjmtileMapResult = clsTileMapService.TileMapReturnValue.shortageImage Or kjmtileMapResult = clsTileMapService.TileMapReturnValue.OK) AndAlso mnuYearVisible.Checked = True Then
            Dim yearstringP As String
            ' An empty YearStr falls back to this pane's age combo text.
            If YearStr = "" Then
                yearstringP = cboMapDataSetAge(CInt(picMap.Tag)).Text
            Else
                yearstringP = YearStr
            End If


            Year_Print(workg, yearstringP, ScrData)
        End If
        BackTileCopyright(workg, ScrData)
        If mnuPictureVisible.Checked = True Then
            picturePositionPrint(workg, ScrData)
        End If
        ' The new bitmap replaces the old one, which is disposed to free GDI memory; the
        ' PictureBox holds BackR until the next printMap.
        workg.Dispose()
        If picMap.Image IsNot Nothing Then
            picMap.Image.Dispose()
        End If
        picMap.Image = BackR
        If mnuMapInformationVisible.Checked = False Then
            picMapInformationa(CInt(picMap.Tag)).Visible = False
        End If
        picMap.Refresh()
    End Sub


    ''' <summary>
    ''' Resets every photo's Visible flag, then marks and draws only those with GPS data that fall
    ''' inside this pane's screen. Visible and ScreenPosition therefore reflect the pane drawn last.
    ''' </summary>
    Private Sub picturePositionPrint(ByRef g As Graphics, ByRef ScrData As Screen_info)
        Dim nowScreenPosi As Point
        For n As Integer = 0 To pictureFileNum - 1
            With pictureFileList(n)
                .Visible = False
                If .Exif.GPSflag = True Then
                    nowScreenPosi = ScrData.getSxSy(.Exif.LatLon.toPointF, MapData.Map)

                    If ScrData.MapScreen_Scale.Contains(nowScreenPosi) Then
                        .Visible = True
                        .ScreenPosition = nowScreenPosi
                        printMarker(g, pictureFileList(n))
                    End If
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Builds the starting area around a dataset's center: X ± 2.5/60 (about 0.0417) and Y ± 1.5/60
    ''' (0.025) in lat/lon units. Both corners are converted to map coordinates and the rectangle
    ''' enclosing them is returned.
    ''' </summary>
    Private Function getInitialMapDataSetArea(DataSetName As String) As RectangleF
        Dim Len1 As Single
        Dim st As strkjmapDataSetList_info = kjmapDataSet.Item(DataSetName)
        Dim centerpoint As PointF = st.centerLatLon.toPointF

        Len1 = 2.5
        Dim Len2 As Single = 1.5
        Dim ll1, RS, RE As PointF


        ll1 = New PointF(centerpoint.X - Len1 / 60, centerpoint.Y - Len2 / 60)
        RS = Get_Converted_XY(ll1, MapData.Map)
        ll1 = New PointF(centerpoint.X + Len1 / 60, centerpoint.Y + Len2 / 60)
        RE = Get_Converted_XY(ll1, MapData.Map)
        getInitialMapDataSetArea = Get_Circumscribed_Rectangle(RS, RE)

    End Function


    ''' <summary>
    ''' Pushes each pane's tile settings into its controls, with the form Tag set to "OFF" during
    ''' the update and restored afterwards. The dataset combo is set first so setCboSubDataset can
    ''' rebuild the age list that the sub-ID is then looked up in. A missing ID gives IndexOf -1,
    ''' which clears the selection.
    ''' </summary>
    Public Sub setScrDataSettoControl()
        Dim mapSetKjmap() As String, mapSetBack() As String
        Dim Tenp As String
        Tenp = Me.Tag
        Me.Tag = "OFF"
        ' The ID lists come only from combos 0 and 4 and are used for all four panes of each kind.
        mapSetBack = getComboboxMapID(0)
        mapSetKjmap = getComboboxMapID(4)

        For n1 As Integer = 0 To 3
            With ScrData(n1)
                cboMapDataSet(n1).SelectedIndex = Array.IndexOf(mapSetBack, .KJTile.TileMapID)
                chkKjmapVisible(n1).Checked = .KJTile.Visble
                chkKjmapTransparentFlag(n1).Checked = .KJTile.TransparentF
                tracBarKjmap(n1).Value = .KJTile.AlphaValue
                setCboSubDataset(n1)
                Dim mapIDList() As String = getComboboxAgeID(n1)
                cboMapDataSetAge(n1).SelectedIndex = Array.IndexOf(mapIDList, .KJTile.TileMapIDSub)
                '次は背景図ID設定
                cboMapDataSet(n1 + 4).SelectedIndex = Array.IndexOf(mapSetKjmap, .BackTile.TileMapID)
                ' No transparency checkbox is set for the background layer.
                chkKjmapVisible(n1 + 4).Checked = .BackTile.Visble
                tracBarKjmap(n1 + 4).Value = .BackTile.AlphaValue
                setCboSubDataset(n1 + 4)
                Dim mapIDListBack() As String = getComboboxAgeID(n1 + 4)
                cboMapDataSetAge(n1 + 4).SelectedIndex = Array.IndexOf(mapIDListBack, .BackTile.TileMapIDSub)
            End With


        Next
        Me.Tag = Tenp
    End Sub
    ''' <summary>
    ''' Returns the item IDs in item order, so Array.IndexOf on the result gives the matching combo
    ''' index. Every item must be a clsMyComboBoxItem.
    ''' </summary>
    Private Function getComboboxMapID(n As Integer) As String()
        Dim mapSet(cboMapDataSet(n).Items.Count - 1) As String
        For i As Integer = 0 To cboMapDataSet(n).Items.Count - 1
            Dim it2 As clsMyComboBoxItem = cboMapDataSet(n).Items(i)
            mapSet(i) = it2.Id
        Next
        Return mapSet
    End Function
    ''' <summary>
    ''' Same as getComboboxMapID, but for the age combo n.
    ''' </summary>
    Private Function getComboboxAgeID(n As Integer) As String()
        Dim mapSet(cboMapDataSetAge(n).Items.Count - 1) As String
        For i As Integer = 0 To cboMapDataSetAge(n).Items.Count - 1
            Dim it2 As clsMyComboBoxItem = cboMapDataSetAge(n).Items(i)
            mapSet(i) = it2.Id
        Next
        Return mapSet
    End Function

    ''' <summary>
    ''' Refills age combo n from the dataset selected in combo n. Indexes 0–3 list historical ages
    ''' (folder name as ID, year range as text) plus a final "standard" entry; 4 and up list the
    ''' background tile variants. Nested inside setScrDataSettoControl, tenp is already "OFF", so
    ''' the Tag stays "OFF" until the outer call restores it.
    ''' </summary>
    Private Sub setCboSubDataset(n As Integer)
        Dim cmbItem As clsMyComboBoxItem
        Dim tenp As String = Me.Tag
        Me.Tag = "OFF"
        cmbItem = cboMapDataSet(n).SelectedItem
        cboMapDataSetAge(n).Items.Clear()
        If n <= 3 Then
            Dim dataSetInfo As strkjmapDataSetList_info
            dataSetInfo = kjmapDataSet.Item(cmbItem.Id)
            For s1 As Integer = 0 To dataSetInfo.AgeDataSet.Count - 1
                Dim ageInfo As strkjmapDataSetAge_Info = dataSetInfo.AgeDataSet.Item(s1)
                Dim dataY As String = clsGeneric.get_DataYear(ageInfo.StartYear, ageInfo.EndYear)
                cboMapDataSetAge(n).Items.Add(New clsMyComboBoxItem(ageInfo.FolderName, dataY))
            Next
            cboMapDataSetAge(n).Items.Add(New clsMyComboBoxItem("standard", "地理院地図"))
        Else
            With cboMapDataSetAge(n)
                .Items.Clear()
                Dim Tilelist() As strTileMapData_Info
                Tilelist = TileMap.getTileMapList_by_ID(cmbItem.Id)
                For s1 As Integer = 0 To Tilelist.Length - 1
                    .Items.Add(New clsMyComboBoxItem(Tilelist(s1).IDSub, Tilelist(s1).Name))
                Next
            End With

        End If
        Me.Tag = tenp
    End Sub
    Public Sub BackTileCopyright(ByRef g As Graphics, ByRef ScrData As Screen_info)
        If ScrData.BackTile.Visble = True Then
            Dim bkYearst As strTileMapData_Info
            bkYearst = TileMap.getTileMap_by_ID(ScrData.BackTile.TileMapID, ScrData.BackTile.TileMapIDSub)
            Dim outInfoFont As Font = New System.Drawing.Font(My.Settings.Font, My.Settings.OutMapInformationFontSize, FontStyle.Regular, GraphicsUnit.Point)
            Dim TextWidth As Single = g.MeasureString(bkYearst.Copyright, outInfoFont).Width
            Dim TextHeight As Single = g.MeasureString(bkYearst.Copyright, outInfoFont).Height
            Dim Rect2 As Rectangle = New Rectangle(New Point(5, CInt(ScrData.MapScreen_Scale.Height - TextHeight - 15)),
                                        New Size(CInt(TextWidth + 10), CInt(TextHeight + 10)))
            Dim Backbr2 As SolidBrush = New SolidBrush(Color.FromArgb(200, 255, 255, 255))
            g.FillRectangle(Backbr2, Rect2)
            Dim pointT As System.Drawing.Point = New System.Drawing.Point(10, CInt(ScrData.MapScreen_Scale.Height - TextHeight - 10))
            g.DrawString(bkYearst.Copyright, outInfoFont, Brushes.Black, pointT)
            Backbr2.Dispose()
            outInfoFont.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Draws the year label at the top-left on a white box at (5,5), with the text at (10,10). The
    ''' box height is measured from "0", so it stays the same whatever the year text is.
    ''' </summary>
    Public Sub Year_Print(ByRef g As Graphics, YearText As String, ByRef ScrData As Screen_info)
        If ScrData.KJTile.Visble = True Then
            Dim YearFont As Font
            Dim TextWidth, BackHeight As Single
            YearFont = New Font(My.Settings.Font, My.Settings.YearFontSize, FontStyle.Regular, GraphicsUnit.Point)
            TextWidth = g.MeasureString(YearText, YearFont).Width
            BackHeight = g.MeasureString("0", YearFont).Height
            Dim Rect2 As Rectangle = New Rectangle(New Point(5, 5), New Size(CInt(TextWidth + 10), CInt(BackHeight + 10)))
            Dim Backbr2 As SolidBrush = New SolidBrush(Color.FromArgb(200, 255, 255, 255))
            g.FillRectangle(Backbr2, Rect2)
            Dim pointT As Point = New Point(10, 10)
            g.DrawString(YearText, YearFont, Brushes.Black, pointT)
            Backbr2.Dispose()
            YearFont.Dispose()
        End If
    End Sub

End Class
