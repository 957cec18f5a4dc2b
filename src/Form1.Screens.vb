' Drives the up-to-four map screens of the main form. It makes sure the data folders and files
' exist, fills each screen's ScrData entry with a dataset and an age sub-dataset, and turns
' buttons, combo boxes, check boxes and keys into changes to ScrData. Each change is followed by
' printMap and, where the view moved, picMapScreenLink. Control Tags 0–3 address the KJTile layer
' of screens 0–3, and Tags 4–7 address the BackTile layer of screen Tag−4. Setting Me.Tag to "OFF"
' silences the handlers while the code changes controls itself. ResizeScreen lays out the picture
' boxes, and getScrenBitMap reassembles their images into one bitmap.
Imports System.Xml

Partial Public Class Form1

    ''' <summary>
    ''' Returns False only when a folder cannot be created, or when a data file was absent and its
    ''' download also failed. A failed download of a file that already existed does not stop
    ''' startup.
    ''' </summary>
    Private Function CheckKjmapDataFile() As Boolean

        '必要なフォルダーの存在チェック

        If System.IO.Directory.Exists(DataFolder) = False Then
            ' MakeFolder is attempted only for a missing folder. If it fails, the message is shown
            ' and the function ends before any file check.
            If clsGeneric.MakeFolder(DataFolder) = False Then
                MsgBox(DataFolder & "を作成できなかったため、終了します。", MsgBoxStyle.Exclamation)
                Return False
            End If
        End If

        If System.IO.Directory.Exists(TileMapFolder) = False Then
            If clsGeneric.MakeFolder(TileMapFolder) = False Then
                MsgBox(TileMapFolder & "を作成できなかったため、終了します。", MsgBoxStyle.Exclamation)
                Return False
            End If
        End If

        'フォルダー名込みのファイル
        Dim mapdata_jsFile As String = DataFolder & "\kjmapdata.js"
        Dim tilemapdataFile As String = DataFolder & "\tilemapdata.xml"

        'kjmapdata.jsがあるかどうかチェック
        Dim existkjmapdata_js As Boolean = System.IO.File.Exists(mapdata_jsFile)
        Dim existtilemapdataFile As Boolean = System.IO.File.Exists(tilemapdataFile)

        ' Downloads are attempted only when at least one of the two files is missing. When both
        ' exist, none of the three downloads runs, dataversion.txt included.
        If existkjmapdata_js = False Or existtilemapdataFile = False Then

            'kjmapdata_jsファイルとtilemapdataファイルをダウンロード

            If clsGeneric.Check_and_Download_File(mapdata_jsFile, kjmapdataUrl & "kjmapdata.js", True) = False AndAlso existkjmapdata_js = False Then
                MsgBox("kjmapdata.js をダウンロードできなかったため、終了します。", MsgBoxStyle.Exclamation)
                Return False
            End If

            If clsGeneric.Check_and_Download_File(tilemapdataFile, kjmapdataUrl & "tilemapdata.xml", True) = False AndAlso existtilemapdataFile = False Then
                MsgBox("tilemapdata.xml をダウンロードできなかったため、終了します。", MsgBoxStyle.Exclamation)
                Return False
            End If

            ' The result is not checked, so a failure for dataversion.txt never makes the function
            ' return False.
            clsGeneric.Check_and_Download_File(DataFolder & "\dataversion.txt", kjmapdataUrl & "dataversion.txt", True)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Tag 0–3 reads the KJTile of that screen, and 4–7 reads the BackTile of screen Tag−4. For
    ''' example, Tag 6 uses ScrData(2).BackTile. sender.tag is read late-bound.
    ''' </summary>
    Private Sub btnCommentary_Click(sender As Object, e As EventArgs)
        Dim intIndex As Integer = CInt(sender.tag)
        Dim tmapinfo As strTileMapData_Info
        If intIndex <= 3 Then
            tmapinfo = TileMap.getTileMap_by_ID(ScrData(intIndex).KJTile.TileMapID, ScrData(intIndex).KJTile.TileMapIDSub)
            ' For the "standard" sub id on the KJTile side, the CommentaryURL from the tile map
            ' info is replaced by a fixed web map address before it is opened.
            If ScrData(intIndex).KJTile.TileMapIDSub = "standard" Then
                tmapinfo.CommentaryURL = "http://maps.gsi.go.jp/#5/35.119909/137.504883"
            End If
        Else
            tmapinfo = TileMap.getTileMap_by_ID(ScrData(intIndex - 4).BackTile.TileMapID, ScrData(intIndex - 4).BackTile.TileMapIDSub)
        End If
        ' Opens the URL with the system's default handler. cboMapDataSetAge_SelectedIndexChanged
        ' disables this button when the URL is empty.
        System.Diagnostics.Process.Start(tmapinfo.CommentaryURL)
    End Sub

    ''' <summary>
    ''' Uses the same Tag layout as btnCommentary_Click. A KJTile that is not "standard" falls back
    ''' to clicking mnuMapLegend instead of opening a URL.
    ''' </summary>
    Private Sub btnLegend_Click(sender As Object, e As EventArgs)
        Dim intIndex As Integer = CInt(sender.tag)
        If intIndex <= 3 Then
            If ScrData(intIndex).KJTile.TileMapIDSub = "standard" Then
                System.Diagnostics.Process.Start("http://www.gsi.go.jp/common/000058211.pdf")
            Else
                mnuMapLegend.PerformClick()
            End If
        Else
            Dim tmapinfo = TileMap.getTileMap_by_ID(ScrData(intIndex - 4).BackTile.TileMapID, ScrData(intIndex - 4).BackTile.TileMapIDSub)
            System.Diagnostics.Process.Start(tmapinfo.LegendURL)
        End If
    End Sub

    ''' <summary>
    ''' The Tag encodes both the screen and the zoom step: screen = Tag Mod 4 and step = (−Tag) \ 4,
    ''' truncated toward zero. For example, Tag 5 gives screen 1 and step −1, while Tags 0–3 give
    ''' step 0.
    ''' </summary>
    Private Sub PlusMinusButtonClick(sender As Object, e As EventArgs)

        Dim intIndex As Integer = CInt(sender.tag)

        Dim intScrNo As Integer = intIndex Mod 4

        ' Zooms about the picture box centre; \ keeps the centre coordinates integral.
        picMapImageOperation.pictureBoxMouseWheel(picMap(intScrNo), New Point(picMap(intScrNo).Width \ 2, picMap(intScrNo).Height \ 2), -intIndex \ 4, ScrData(intScrNo))

        ' The redraw follows the wheel operation, so it shows the state that operation left, and
        ' the linked screens are updated only after this screen is drawn.
        printMap(picMap(intScrNo), ScrData(intScrNo), True, "")

        '関連づけスクリーンが連動している場合は、縮尺データセットの連動
        picMapScreenLink(intScrNo)

    End Sub

    ''' <summary>
    ''' All four screens get the same dataset id, LastUsedDetaset, and differ only in their age
    ''' sub-dataset. The tmapList returned for that id must hold at least one entry, because
    ''' tmapList(0) is always read.
    ''' </summary>
    Private Sub initScrData()

        'スクリーンの初期設定－データセット一覧の設定、地図データの初期描画エリアの設定

        Dim tmapList() As strTileMapData_Info

        tmapList = TileMap.getTileMapList_by_ID(My.Settings.LastUsedDetaset)

        Dim lngTmapNumber As Integer = tmapList.Length

        For intScrNo As Integer = 0 To 3

            ' Each screen gets a margin of 3 on every side and starts from the circumscribed
            ' rectangle of MapData.Map.
            ScrData(intScrNo).init(picMap(intScrNo), New ScreenMargin(3, 3, 3, 3), MapData.Map.Circumscribed_Rectangle, True)

            'データセットＩＤは共通。ただし、最後にセットされたデータセットＩＤをデフォルトとする
            ScrData(intScrNo).KJTile.TileMapID = My.Settings.LastUsedDetaset
            ScrData(intScrNo).KJTile.Visble = True
            ScrData(intScrNo).KJTile.TransparentF = False
            ScrData(intScrNo).KJTile.AlphaValue = 100

            'スクリーンナンバーに合わせて、年代別データセットを設定

            Select Case intScrNo
                Case 0
                    '一番新しい年代別データセットを設定
                    ScrData(intScrNo).KJTile.TileMapIDSub = tmapList(0).IDSub
                Case 1
                    ' The ages are spread evenly across the screens: with 10 entries, screens 0–3
                    ' get indices 0, (9\3)=3, 6 and 9. With a single entry, all four use index 0.
                    ScrData(intScrNo).KJTile.TileMapIDSub = tmapList((lngTmapNumber - 1) \ 3).IDSub
                Case 2
                    ScrData(intScrNo).KJTile.TileMapIDSub = tmapList(((lngTmapNumber - 1) \ 3) * 2).IDSub
                Case 3
                    ScrData(intScrNo).KJTile.TileMapIDSub = tmapList(lngTmapNumber - 1).IDSub
            End Select

            '背景地図用地図デフォルト設定
            ScrData(intScrNo).BackTile.TileMapID = "gsimap"
            ScrData(intScrNo).BackTile.TileMapIDSub = "standard"
            ScrData(intScrNo).BackTile.Visble = False
            ScrData(intScrNo).BackTile.AlphaValue = 100

            '初期描画エリアを取得
            ScrData(intScrNo).ScrView = getInitialMapDataSetArea(ScrData(intScrNo).KJTile.TileMapID)

        Next

    End Sub

    ''' <summary>
    ''' With Shift held, Up and Down zoom by one wheel step at the centre, and Left and Right step
    ''' the age combo of the visible layer. Without Shift, the arrows pan by 40 px, or 80 px with
    ''' Ctrl. The A, 1/2/4 and Tab keys are handled in both cases. flgKeyPress marks keys this
    ''' handler consumed, and flgMove marks a view change that needs a redraw and a link update.
    ''' </summary>
    Private Sub pic_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs)
        '十字キーによる移動、またはスクリーン移動
        Dim intSrcNo As Integer = TabControl.SelectedIndex
        Dim flgMove As Boolean = False
        Dim flgKeyPress As Boolean = False

        If My.Computer.Keyboard.ShiftKeyDown = True Then

            Dim pntCenter As New Point(CInt(picMap(intSrcNo).Width / 2), CInt(picMap(intSrcNo).Height / 2))

            Select Case e.KeyCode
                Case Keys.Up
                    picMapImageOperation.pictureBoxMouseWheel(picMap(intSrcNo), pntCenter, 1, ScrData(intSrcNo))
                    flgMove = True
                    flgKeyPress = True
                Case Keys.Down
                    picMapImageOperation.pictureBoxMouseWheel(picMap(intSrcNo), pntCenter, -1, ScrData(intSrcNo))
                    flgMove = True
                    flgKeyPress = True

                Case Keys.Left
                    '年代データセットを一段階戻す
                    If ScrData(intSrcNo).KJTile.Visble = True Then
                        Dim lngItem As Integer = cboMapDataSetAge(intSrcNo).Items.Count

                        Dim lngNewIndex As Integer = cboMapDataSetAge(intSrcNo).SelectedIndex - 1

                        ' Wraps backwards: from index 0 the new index −1 becomes the last item.
                        ' For example, with 5 items it becomes 4.
                        If lngNewIndex = -1 Then lngNewIndex = lngItem - 1

                        cboMapDataSetAge(intSrcNo).SelectedIndex = lngNewIndex
                    ElseIf ScrData(intSrcNo).BackTile.Visble = True Then
                        Dim lngItem As Integer = cboMapDataSetAge(intSrcNo + 4).Items.Count

                        Dim lngNewIndex As Integer = cboMapDataSetAge(intSrcNo + 4).SelectedIndex - 1

                        If lngNewIndex = -1 Then lngNewIndex = lngItem - 1

                        cboMapDataSetAge(intSrcNo + 4).SelectedIndex = lngNewIndex
                    End If

                    flgKeyPress = True

                Case Keys.Right
                    '年代データセットを一段階進める
                    If ScrData(intSrcNo).KJTile.Visble = True Then

                        Dim lngItem As Integer = cboMapDataSetAge(intSrcNo).Items.Count

                        Dim lngnewIndex As Integer = cboMapDataSetAge(intSrcNo).SelectedIndex + 1

                        ' Wraps forwards: one past the last item returns to 0.
                        If lngnewIndex = lngItem Then lngnewIndex = 0

                        cboMapDataSetAge(intSrcNo).SelectedIndex = lngnewIndex

                    ElseIf ScrData(intSrcNo).BackTile.Visble = True Then

                        Dim lngItem As Integer = cboMapDataSetAge(intSrcNo + 4).Items.Count

                        Dim lngnewIndex As Integer = cboMapDataSetAge(intSrcNo + 4).SelectedIndex + 1

                        If lngnewIndex = lngItem Then lngnewIndex = 0

                        cboMapDataSetAge(intSrcNo + 4).SelectedIndex = lngnewIndex
                    End If
                    flgKeyPress = True

            End Select

            ' Skips the panning block so a Shift+arrow does not pan as well. It also skips the
            ' Offset step, whose points would be unset here, while the screen keys and the redraw
            ' for a zoom still run.
            GoTo ChangingScreen

        End If

        Dim pixScrMove As Integer = 40

        If My.Computer.Keyboard.CtrlKeyDown = True Then
            pixScrMove = pixScrMove * 2
        End If

        Dim PointF2 As PointF
        Dim PointF3 As PointF


        Select Case e.KeyCode
            Case Keys.Right
                ' The pan distance is taken in map units by converting two pixel points with
                ' getSRXY and offsetting ScrView by their difference. The result is a move of
                ' exactly pixScrMove pixels at the current scale; Left and Up swap the two points
                ' to reverse the sign.
                PointF2 = ScrData(intSrcNo).getSRXY(New Point(pixScrMove, 0))
                PointF3 = ScrData(intSrcNo).getSRXY(New Point(0, 0))
                flgKeyPress = True
                flgMove = True
            Case Keys.Left
                PointF2 = ScrData(intSrcNo).getSRXY(New Point(0, 0))
                PointF3 = ScrData(intSrcNo).getSRXY(New Point(pixScrMove, 0))
                flgKeyPress = True
                flgMove = True

            Case Keys.Down
                PointF2 = ScrData(intSrcNo).getSRXY(New Point(0, pixScrMove))
                PointF3 = ScrData(intSrcNo).getSRXY(New Point(0, 0))
                flgKeyPress = True
                flgMove = True


            Case Keys.Up
                PointF2 = ScrData(intSrcNo).getSRXY(New Point(0, 0))
                PointF3 = ScrData(intSrcNo).getSRXY(New Point(0, pixScrMove))
                flgKeyPress = True
                flgMove = True

        End Select

        If flgMove = True Then
            ' Runs only for a plain arrow key; other keys leave PointF2 and PointF3 unset, and
            ' this guard keeps them unused.
            ScrData(intSrcNo).ScrView.Offset(PointF2.X - PointF3.X, PointF2.Y - PointF3.Y)
        End If

ChangingScreen:

        'スクリーンの入れ替え
        If e.KeyCode = Keys.A And mnuScreenLink.Checked = False Then
            mnuArrangeOtherScreen.PerformClick()
            flgKeyPress = True
        End If

        'スクリーンの数を変える
        If (e.KeyCode = Keys.D1 Or e.KeyCode = Keys.NumPad1) Then
            rbOneScreeen.Checked = True
            flgKeyPress = True
        ElseIf (e.KeyCode = Keys.D2 Or e.KeyCode = Keys.NumPad2) Then
            rbTwoScreen.Checked = True
            flgKeyPress = True
        ElseIf (e.KeyCode = Keys.D4 Or e.KeyCode = Keys.NumPad4) Then
            rbFourScreen.Checked = True
            flgKeyPress = True
        End If

        ' Tab does nothing in one-screen mode. In two-screen mode it toggles 0↔1 whatever Shift
        ' says. In four-screen mode it moves forward, or backward with Shift, with wrap-around: 3
        ' goes forward to 0, and 0 goes back to 3.
        If e.KeyCode = Keys.Tab And rbOneScreeen.Checked = False Then
            Dim intNewIndex As Integer
            Dim ScrCenter As Point
            If My.Computer.Keyboard.ShiftKeyDown = True Then
                Select Case True
                    Case rbTwoScreen.Checked
                        If intSrcNo = 0 Then
                            intNewIndex = 1
                        Else
                            intNewIndex = 0
                        End If
                    Case rbFourScreen.Checked
                        intNewIndex = intSrcNo - 1
                        If intNewIndex = -1 Then intNewIndex = 3
                End Select
            Else
                Select Case True
                    Case rbTwoScreen.Checked
                        If intSrcNo = 0 Then
                            intNewIndex = 1
                        Else
                            intNewIndex = 0
                        End If

                    Case rbFourScreen.Checked
                        intNewIndex = intSrcNo + 1
                        If intNewIndex = 4 Then intNewIndex = 0
                End Select
            End If
            TabControl.SelectedIndex = intNewIndex
            flgKeyPress = True

            ScrCenter = New Point(CInt(picMap(intNewIndex).Width / 2), CInt(picMap(intNewIndex).Height / 2))
            ' The mouse cursor is moved to the centre of the newly selected screen.
            Cursor.Position = picMap(intNewIndex).PointToScreen(ScrCenter)

        End If

        ' The redraw uses intSrcNo, the screen that was selected before any Tab change in this
        ' call.
        If flgMove = True Then
            printMap(picMap(intSrcNo), ScrData(intSrcNo), True, "")

            picMapScreenLink(intSrcNo)
        End If

        ' Marking a handled key as an input key keeps arrows and Tab with the control instead of
        ' moving focus.
        e.IsInputKey = flgKeyPress

    End Sub

    ''' <summary>
    ''' Tags 0–3 copy visibility, transparency and alpha into the KJTile. Tags 4–7 copy only
    ''' visibility and alpha into the BackTile and then map intSrcNo back to the screen number that
    ''' printMap needs.
    ''' </summary>
    Private Sub chkKjmap_CheckedChanged(sender As Object, e As EventArgs)

        If Me.Tag = "OFF" Then Exit Sub

        Dim intSrcNo As Integer = CInt(Val(sender.Tag))

        If intSrcNo <= 3 Then
            ScrData(intSrcNo).KJTile.Visble = chkKjmapVisible(intSrcNo).Checked
            ScrData(intSrcNo).KJTile.TransparentF = chkKjmapTransparentFlag(intSrcNo).Checked
            ScrData(intSrcNo).KJTile.AlphaValue = tracBarKjmap(intSrcNo).Value
        Else
            ScrData(intSrcNo - 4).BackTile.Visble = chkKjmapVisible(intSrcNo).Checked
            ScrData(intSrcNo - 4).BackTile.AlphaValue = tracBarKjmap(intSrcNo).Value
            intSrcNo = intSrcNo - 4
        End If

        If Me.Tag <> "OFF" Then printMap(picMap(intSrcNo), ScrData(intSrcNo), True, "")

    End Sub

    ''' <summary>
    ''' For Tags 0–3 the dataset change resets the view to the dataset's initial area, refills the
    ''' age combo and selects its first item. Selecting that item runs
    ''' cboMapDataSetAge_SelectedIndexChanged, which sets the sub id and redraws.
    ''' </summary>
    Private Sub cboMapDataSet_SelectedIndexChanged(sender As Object, e As EventArgs)

        'データセット一覧の選択によりデータセットを変更

        If Me.Tag = "OFF" Then Exit Sub

        Dim mycombo As ComboBoxEx = sender
        If mycombo.SelectedIndex = -1 Then Exit Sub

        Dim intSrcNo As Integer = CInt(mycombo.Tag)

        Dim myItem As clsMyComboBoxItem
        myItem = DirectCast(mycombo.SelectedItem, clsMyComboBoxItem)

        If intSrcNo <= 3 Then
            'KJTile.TileMapを直接書き換えると、パフォーマンスが低下するので、ScrView.basetilemapのほうを書き換える。
            Dim datSetData As strkjmapDataSetList_info = kjmapDataSet(myItem.Id)

            With cboMapDataSetAge(intSrcNo)

                .Items.Clear()

                ScrData(intSrcNo).ScrView = getInitialMapDataSetArea(myItem.Id)

                '年代選択ボックスの設定
                setCboSubDataset(intSrcNo)

                ' TileMapID must be set before SelectedIndex = 0, because the age handler looks up
                ' tile info with KJTile.TileMapID.
                ScrData(intSrcNo).KJTile.TileMapID = myItem.Id

                .SelectedIndex = 0

            End With

            ' A change on screen 0 is copied to screens 1–3. Me.Tag is "OFF" only around their
            ' dataset combo assignment, so this handler is not re-entered once for each screen.
            If intSrcNo = 0 Then
                For j As Integer = 1 To 3

                    ' データセット一覧をコピー
                    Me.Tag = "OFF"

                    cboMapDataSet(j).SelectedIndex = mycombo.SelectedIndex

                    Me.Tag = ""
                    ScrData(j).ScrView = ScrData(0).ScrView
                    ScrData(j).KJTile.TileMapID = myItem.Id

                    '年代選択ボックスの設定
                    setCboSubDataset(j)
                Next j

                ' Spreads the ages as initScrData does: with 7 ages, screens 1–3 get indices 2, 4
                ' and 6. Me.Tag is no longer "OFF", so each assignment runs the age handler and
                ' redraws that screen.
                cboMapDataSetAge(1).SelectedIndex = (datSetData.AgeDataSet.Count - 1) \ 3
                cboMapDataSetAge(2).SelectedIndex = ((datSetData.AgeDataSet.Count - 1) \ 3) * 2
                cboMapDataSetAge(3).SelectedIndex = datSetData.AgeDataSet.Count - 1

            End If

        Else
            ' For Tags 4–7 the age combo of the same index belongs to the background layer; its id
            ' changes and its first age is selected.
            With cboMapDataSetAge(intSrcNo)
                ScrData(intSrcNo - 4).BackTile.TileMapID = myItem.Id

                '年代選択ボックスの設定
                setCboSubDataset(intSrcNo)

                .SelectedIndex = 0
            End With
        End If

    End Sub

    ''' <summary>
    ''' intObjNo keeps the original Tag for indexing the control arrays, while intID is reduced to
    ''' the screen number. For a KJTile item named "地理院地図", the tile info is looked up under
    ''' "gsimap" rather than the screen's own dataset id.
    ''' </summary>
    Private Sub cboMapDataSetAge_SelectedIndexChanged(sender As Object, e As EventArgs)
        If Me.Tag = "OFF" Then Exit Sub

        Dim mycombo As ComboBoxEx = sender

        If mycombo.SelectedIndex = -1 Then Exit Sub

        Dim intID As Integer = CInt(mycombo.Tag)

        Dim myItem As clsMyComboBoxItem

        myItem = DirectCast(mycombo.SelectedItem, clsMyComboBoxItem)

        Dim intObjNo As Integer 'オブジェクト番号
        Dim strTileID As String '選んだデータセットはKJTileかBackTileか？なるMapデータセットIDになる

        intObjNo = intID

        If intID <= 3 Then
            If myItem.Name = "地理院地図" Then
                ScrData(intID).KJTile.TileMapIDSub = myItem.Id
                strTileID = "gsimap"
            Else
                ScrData(intID).KJTile.TileMapIDSub = myItem.Id
                strTileID = ScrData(intID).KJTile.TileMapID
            End If
        Else
            ScrData(intID - 4).BackTile.TileMapIDSub = myItem.Id
            strTileID = ScrData(intID - 4).BackTile.TileMapID
            intID = intID - 4
        End If

        Dim objtmapa As strTileMapData_Info
        objtmapa = TileMap.getTileMap_by_ID(strTileID, myItem.Id)

        ' The legend button is enabled or disabled here only for background layers; the commentary
        ' button for both layers follows whether its URL is empty.
        If intObjNo >= 4 Then btnLegend(intObjNo).Enabled = Not (objtmapa.LegendURL = "")
        btnCommenary(intObjNo).Enabled = Not (objtmapa.CommentaryURL = "")


        If Me.Tag <> "OFF" Then

            printMap(picMap(intID), ScrData(intID), True, "")

            '選択された年代を表示する。
            TimeFlash.Interval = 3000
            TimeFlash.Start()
            lblFlash.Parent = picMap(intID)
            lblFlash.Font = New Font(My.Settings.Font, 18, GraphicsUnit.Point)
            lblFlash.BorderStyle = BorderStyle.FixedSingle
            lblFlash.Text = mycombo.Text
            lblFlash.AutoSize = True

            ' The position is computed after Text and AutoSize are set, so lblFlash.Width already
            ' fits the new text. The label is centred horizontally at a quarter of the height.
            lblFlash.Location = New Point(picMap(intID).Width / 2 - lblFlash.Width / 2, picMap(intID).Height / 4)

            lblFlash.Visible = True

            ' Choosing an age makes the layer visible by checking its box when it was off.
            If chkKjmapVisible(intObjNo).Checked = False Then
                chkKjmapVisible(intObjNo).Checked = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clamps InnerRect into OuterRect, top and left first, then bottom and right. The later
    ''' bottom/right rules win when the inner rectangle is larger. Example: with outer (0,0,100,100)
    ''' and inner (90,−5,20,20), Y becomes 0 and then, because Right 110 &gt; 100, X becomes 80.
    ''' </summary>
    Private Sub getInnerRectPosition(ByRef InnerRect As Rectangle,
                                     ByVal OuterRect As Rectangle)

        '枠内に小枠が入るような小枠の座標を計算
        If InnerRect.Y < OuterRect.Y Then InnerRect.Y = OuterRect.Y

        If InnerRect.X < OuterRect.X Then InnerRect.X = OuterRect.X

        If InnerRect.Bottom > OuterRect.Bottom Then InnerRect.Y = OuterRect.Bottom - InnerRect.Height

        If InnerRect.Right > OuterRect.Right Then InnerRect.X = OuterRect.Right - InnerRect.Width

    End Sub

    Private Sub mnuClose_Click(sender As Object, e As EventArgs) Handles mnuClose.Click
        Me.Close()
    End Sub

    Private Sub mnuVersion_Click(sender As Object, e As EventArgs) Handles mnuVersion.Click
        Dim frmV As New frmVersionInfo

        ' A dialog shown modally is not disposed on close, so Dispose is called once it returns.
        frmV.ShowDialog(Me)

        frmV.Dispose()

    End Sub

    Private Sub mnuWeb_Click(sender As Object, e As EventArgs) Handles mnuWeb.Click

        System.Diagnostics.Process.Start("http://mapsite.example/kjmap/")

    End Sub

    Private Sub ReadmetxtRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReadmetxtRToolStripMenuItem.Click
        Try
            ' Any exception from Process.Start, such as a missing readme.txt, is shown as a
            ' message instead of propagating.
            System.Diagnostics.Process.Start(IO.Path.Combine(My.Application.Info.DirectoryPath, "readme.txt"))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ResizeScreen()

        'スクリーンの枠についての設定（デフォルトは4pixel)

        '----------スクリーンの枠を変更した場合
        Dim Offset As Integer = Separate_picMapWidth
        ' Offset is the gap left between neighbouring screens.
        Dim orgSSize As Size = SplitContainer1.Panel2.ClientSize   ' スプリットコンテナの右枠サイズ　－　左上座標は0,0とする

        '------------spritcontainer.panel2.clientsizeは、時折０になることがある

        '初期画面はピクチャーボックス全体に表示する。
        Dim ScrCenter As Point = New Point(CInt(orgSSize.Width / 2), CInt(orgSSize.Height / 2))

        'ピクチャーボックスのサイズを決定


        Dim Top As Integer = 0

        SuspendLayout()
        Select Case True
            Case rbOneScreeen.Checked
                picMap(0).Visible = True
                picMap(1).Visible = False
                picMap(2).Visible = False
                picMap(3).Visible = False

                With picMap(0)
                    .Top = Top
                    .Left = 0
                    .Width = orgSSize.Width
                    .Height = orgSSize.Height
                End With

            Case rbTwoScreen.Checked
                picMap(0).Visible = True
                picMap(1).Visible = True
                picMap(2).Visible = False
                picMap(3).Visible = False

                ' Each half is W/2 − gap/2 wide, and the right half starts at W/2 + gap/2. For
                ' example, with W=800 and gap=4, the widths are 398 and the right half's Left is
                ' 402, ending at 800.
                Dim width As Integer = CInt(orgSSize.Width / 2 - Offset / 2)

                With picMap(0)
                    .Top = Top
                    .Left = 0
                    .Width = width
                    .Height = orgSSize.Height
                End With

                With picMap(1)
                    .Top = Top
                    .Left = CInt(orgSSize.Width / 2 + Offset / 2)
                    .Width = width
                    .Height = orgSSize.Height
                End With
            Case rbFourScreen.Checked
                ' Four-screen mode applies the same half-minus-gap split to both width and height.
                Dim Width As Integer = CInt(orgSSize.Width / 2 - Offset / 2)
                Dim Height As Integer = CInt(orgSSize.Height / 2 - Offset / 2)

                picMap(0).Visible = True
                picMap(1).Visible = True
                picMap(2).Visible = True
                picMap(3).Visible = True

                With picMap(0)
                    .Top = Top
                    .Left = 0
                    .Width = Width
                    .Height = Height
                End With

                With picMap(1)
                    .Top = Top
                    .Left = CInt(orgSSize.Width / 2 + Offset / 2)
                    .Width = Width
                    .Height = Height
                End With

                With picMap(2)
                    .Top = CInt(Top + orgSSize.Height / 2 + Offset / 2)
                    .Left = 0
                    .Width = Width
                    .Height = Height
                End With

                With picMap(3)
                    .Top = CInt(Top + orgSSize.Height / 2 + Offset / 2)
                    .Left = CInt(orgSSize.Width / 2 + Offset / 2)
                    .Width = Width
                    .Height = Height
                End With
        End Select

        ' SuspendLayout/ResumeLayout batches the size and position changes into a single layout
        ' pass.
        ResumeLayout()

    End Sub

    Private Sub SplitContainer1_Resize(sender As Object, e As EventArgs) Handles SplitContainer1.SplitterMoved, SplitContainer1.Resize

        ' Layout and redraw wait until MapData exists, because resize events can arrive before the
        ' map data is loaded.
        If MapData Is Nothing = False Then

            ResizeScreen()

            printAllMaps()

        End If

    End Sub

    ''' <summary>
    ''' All three radio buttons share this handler. Tab page 0 always stays visible, and pages 1–3
    ''' are shown to match the number of screens.
    ''' </summary>
    Private Sub rbFourScreen_CheckedChanged(sender As Object, e As EventArgs) Handles rbFourScreen.CheckedChanged, rbTwoScreen.CheckedChanged, rbOneScreeen.CheckedChanged

        If Me.Tag <> "OFF" Then

            ResizeScreen()

            printAllMaps()

            picThumbsClear()

            Select Case True
                Case rbOneScreeen.Checked

                    _tabPageManager.ChangeTabPageVisible(1, False)
                    _tabPageManager.ChangeTabPageVisible(2, False)
                    _tabPageManager.ChangeTabPageVisible(3, False)

                Case rbTwoScreen.Checked
                    _tabPageManager.ChangeTabPageVisible(1, True)
                    _tabPageManager.ChangeTabPageVisible(2, False)
                    _tabPageManager.ChangeTabPageVisible(3, False)
                Case rbFourScreen.Checked
                    _tabPageManager.ChangeTabPageVisible(1, True)
                    _tabPageManager.ChangeTabPageVisible(2, True)
                    _tabPageManager.ChangeTabPageVisible(3, True)
            End Select

        End If

    End Sub

    Private Sub TimerFlash_Tick(sender As Object, e As EventArgs)
        lblFlash.Visible = False
        TimeFlash.Stop()
    End Sub

    Private Sub Timer_Tick(sender As Object, e As EventArgs)
        'マウスホイールによる画像の拡大／縮小が終了した場合の操作
        Dim mytimer As Timer = DirectCast(sender, Timer)
        ' The timer's Tag holds the screen number to redraw; it is converted implicitly to
        ' Integer.
        Dim intObjNo As Integer = mytimer.Tag

        printMap(picMap(intObjNo), ScrData(intObjNo), True, "")

    End Sub

    Private Sub mnuSettings_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub Form1_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged

    End Sub

    Private Sub Form1_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel

    End Sub

    Private Sub mnuScreenLink_CheckedChanged(sender As Object, e As EventArgs)
        ' Relinks the other screens from the currently selected tab's screen.
        If Me.Tag <> "OFF" Then picMapScreenLink(TabControl.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Builds a bitmap the size of Panel2's client area, plus a 12-pixel strip when UnderLogoF is
    ''' set. The visible screens are drawn at the same offsets ResizeScreen used, followed by
    ''' borders, information boxes, the credit text and the cross cursor. The returned bitmap
    ''' belongs to the caller.
    ''' </summary>
    Public Function getScrenBitMap(ByVal UnderLogoF As Boolean) As Bitmap

        '現在のスクリーンのイメージを取得するファンクション


        'ロゴを 下部に表示する場合は、高さを+12にする。
        Dim logoheight As Integer = 12
        Dim imagesize = logoheight
        If UnderLogoF = False Then imagesize = 0

        'オフスクリーンバッファの作成
        '------------------------------------------------------------------------------------------------
        Dim bmp As Bitmap
        Dim orgSrcnSize As Size = SplitContainer1.Panel2.ClientSize

        bmp = New Bitmap(orgSrcnSize.Width, orgSrcnSize.Height + imagesize)

        Dim g As Graphics = Graphics.FromImage(bmp)

        'ボーダーはすべて黒
        Dim p As New Pen(Color.Black)

        ' The offset is the top-left of the right and lower screens, W/2 + gap/2. For example,
        ' with W=800 and gap=4, offset.X is 402, matching picMap(1).Left.
        Dim offset As Point = New Point(CInt(orgSrcnSize.Width / 2 + Separate_picMapWidth / 2),
                                                CInt(orgSrcnSize.Height / 2 + Separate_picMapWidth / 2))

        Select Case True

            Case rbOneScreeen.Checked

                g.DrawImage(picMap(0).Image, New Point(0, 0))

                ' In one-screen mode the information box is copied only when the logo strip is
                ' requested.
                If UnderLogoF Then copypicMapInformationaBoxImage(g, 1, New Point(0, 0))
            Case rbTwoScreen.Checked

                '描画対象：０，１（左上(0,0)・右上（offset.X, 0)

                g.DrawImage(picMap(0).Image, New Point(0, 0))

                g.DrawImage(picMap(1).Image, New Point(offset.X, 0))

                ' Marks the two edges of the gap between the halves. For example, with widths of
                ' 398, the lines fall at x=398 and x=401.
                g.DrawLine(p, picMap(0).Width, 0, picMap(0).Width, orgSrcnSize.Height)
                g.DrawLine(p, offset.X - 1, 0, offset.X - 1, orgSrcnSize.Height)

                copypicMapInformationaBoxImage(g, 2, offset)

            Case rbFourScreen.Checked
                '描画対象；全部
                g.DrawImage(picMap(0).Image, New Point(0, 0))
                g.DrawImage(picMap(1).Image, New Point(offset.X, 0))
                g.DrawImage(picMap(2).Image, New Point(0, offset.Y))
                g.DrawImage(picMap(3).Image, offset)


                ' Each rectangle starts at −1 and is one pixel larger, so the 1-pixel border falls
                ' just outside the image it frames.
                g.DrawRectangle(p, -1, -1, picMap(0).Width + 1, picMap(0).Height + 1)
                g.DrawRectangle(p, offset.X - 1, -1, picMap(1).Width + 1, picMap(1).Height + 1)
                g.DrawRectangle(p, -1, offset.Y - 1, picMap(2).Width + 1, picMap(2).Height + 1)
                g.DrawRectangle(p, offset.X - 1, offset.Y - 1, picMap(3).Width + 1, picMap(3).Height + 1)

                copypicMapInformationaBoxImage(g, 4, offset)

        End Select

        ' The text is 10 pixels high, two less than the logo strip, so it fits inside the strip.
        Dim f_msg As New Font(My.Settings.Font, logoheight - 2, FontStyle.Regular, GraphicsUnit.Pixel)

        Dim msg As String = "今昔マップ3／今昔マップ on the web 　(C)山田 太郎"
        ' The credit goes either into the grey strip under the screens or into a semi-transparent
        ' white box drawn over the image.
        If UnderLogoF Then
            g.FillRectangle(Brushes.Gray, 0, orgSrcnSize.Height, orgSrcnSize.Width, logoheight)
            g.DrawString(msg, f_msg, Brushes.Black, 5, orgSrcnSize.Height + 1)
        Else
            Dim MsgLength As Single

            MsgLength = g.MeasureString(msg, f_msg).Width

            ' The overlay is placed from picMap(0).Height, so in four-screen mode it sits at the
            ' lower-left of the top-left screen rather than the whole composite.
            Dim MsgLocate As New Point(5, Me.picMap(0).Height - logoheight - 15)

            Dim rectMsg As New Rectangle(MsgLocate,
                                         New Size(MsgLength + 10, logoheight + 10))

            Dim backBrush As New SolidBrush(Color.FromArgb(200, 255, 255, 255))

            g.FillRectangle(backBrush, rectMsg)
            g.DrawString(msg, f_msg, Brushes.Black, 10, Me.picMap(0).Height - logoheight - 10)
            backBrush.Dispose()
        End If
        f_msg.Dispose()

        'クロスカーソルを描画
        copyCrossCursor(g, offset)

        ' The Graphics object and the pen are released here, while bmp is returned undisposed.
        g.Dispose()
        p.Dispose()

        Return bmp

    End Function

End Class
