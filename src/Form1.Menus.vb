' Handles the map window's menu, toolbar, search and drag-and-drop actions, and most of them
' finish by redrawing through printAllMaps or printMap. Up to four map screens are kept in
' parallel arrays (picMap, ScrData, picMapInformationa and the combo boxes) indexed 0 to 3, and
' the image helpers treat them as a two-by-two grid when they offset what they draw. Marks live in
' MarkList, with Mark_n counting the valid entries, so adding, deleting, loading and jumping must
' keep that pair in step. Setting Me.Tag to "OFF" makes the CheckedChanged handlers here skip
' their redraw while several menu states change at once. getExifProperty sets the shared
' exifBigEndian flag before its helpers decode any byte values.
Imports System.IO
Imports System.Xml
Partial Public Class Form1

    Private Sub mnuCopy_Click(sender As Object, e As EventArgs) Handles mnuCopy.Click
        'クリップボードへコピー
        Clipboard.SetImage(getScrenBitMap(True))
    End Sub

    ''' <summary>
    ''' Does nothing unless the mouse is over a map. For each visible screen i, the column is i Mod
    ''' 2 and the row is i \ 2, so screen 3 is shifted by (CP.X, CP.Y) and screen 1 by (CP.X, 0) to
    ''' place its cross on the composite image.
    ''' </summary>
    Private Sub copyCrossCursor(ByRef g As Graphics, CP As Point)
        'マウスカーソル下の緯度経度位置へ十字カーソルを描写する。
        If Not MouseInFlag Then Exit Sub

        For i As Integer = 0 To 3
            If Not picMap(i).Visible Then Continue For
            ' 十字カーソルの位置の計算
            Dim dx As Integer = (i Mod 2) * CP.X
            Dim dy As Integer = (i \ 2) * CP.Y

            '緯度経度の画面のXY座標への変換
            Dim p As PointF = ScrData(i).getSxSy(Get_Converted_XY(MouseLatLon.toPointF, MapData.Map))
            ' The bounds test uses the screen's own coordinates, before the grid offset is added,
            ' so a position outside that screen's picture draws no cross on a neighbouring screen.
            If Check_PointInBox(p.X, p.Y, 0, New Rectangle(0, 0, picMap(i).Width, picMap(i).Height)) Then
                ' カーソルを描く
                p.X = p.X + dx
                p.Y = p.Y + dy
                Dim pen As New Pen(Color.Black, 2)
                g.DrawLine(pen, p.X - 10, p.Y, p.X + 10, p.Y)
                g.DrawLine(pen, p.X, p.Y - 10, p.X, p.Y + 10)
                pen.Dispose()
            End If

        Next i

    End Sub

    ''' <summary>
    ''' Only the first mx panels are considered. Each panel's Left and Top are relative to its own
    ''' screen, so the same column and row offsets as the cross cursor move it into place on the
    ''' combined image.
    ''' </summary>
    Private Sub copypicMapInformationaBoxImage(ByRef g As Graphics, mx As Integer, CP As Point)
        'グラフィックイメージに情報パネルを描く。
        Dim i As Integer, dx As Integer
        Dim dy As Integer
        For i = 0 To mx - 1
            If Not picMapInformationa(i).Visible Then Continue For
            dx = (i Mod 2) * CP.X
            dy = (i \ 2) * CP.Y
            g.DrawImage(picMapInformationa(i).Image, New Point(dx + picMapInformationa(i).Left, dy + picMapInformationa(i).Top))
        Next

    End Sub

    Private Sub mnuViewItems_CheckedChanged(sender As Object, e As EventArgs) Handles _
    mnuScaleVisible.CheckedChanged, mnuCrossCursorVisible.CheckedChanged, mnuYearVisible.CheckedChanged, _
    mnuMapFrameVisible.CheckedChanged, mnuMapInformationVisible.CheckedChanged, mnuMarkVisible.CheckedChanged,
    mnuGraphic.CheckedChanged, mnuPictureVisible.CheckedChanged

        ' The "OFF" tag suppresses the redraw while other code toggles menu checks in bulk. The
        ' Visible test skips redraws that fire during form setup.
        If Me.Tag <> "OFF" And Me.Visible Then
            printAllMaps()
        End If
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        '検索ボタンをクリック

        Dim KeyWord As String = txtSearchBox.Text
        ' An empty keyword stops the search before any network request is made.
        If KeyWord = "" Then
            MsgBox("検索文字を入力して下さい。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim Candidate As New ArrayList
        Dim settings As New XmlReaderSettings
        settings.IgnoreWhitespace = True
        settings.IgnoreComments = True

        Dim tagstr As String = ""
        ' Pass 0 queries the station series and pass 1 the address series. The address query runs
        ' only when the station query found no candidates, because candidates from both passes
        ' accumulate in the same list.
        For j As Integer = 0 To 1
            Try
                ' The keyword is percent-encoded, so spaces and Japanese text survive inside the
                ' query string.
                Dim URL As String = "http://geocode.csis.u-tokyo.ac.jp/cgi-bin/simple_geocode.cgi?" _
                    + "charset=UTF8&addr=" + Uri.EscapeDataString(KeyWord)
                If j = 0 Then URL = URL & "&series=STATION" Else URL = URL & "&series=ADDRESS"

                Dim reader As XmlReader = XmlReader.Create(URL, settings)
                Dim LatLon As strLatLon
                Try
                    ' tagstr keeps the name of the most recent element, so each text node is
                    ' assigned to the longitude or latitude field of its enclosing element. Each
                    ' closing candidate element appends the values gathered so far.
                    While reader.Read()
                        Select Case reader.NodeType
                            Case XmlNodeType.Element
                                tagstr = reader.Name
                            Case XmlNodeType.Text
                                Select Case tagstr
                                    Case "longitude"
                                        LatLon.Longitude = CSng(Val(reader.Value))
                                    Case "latitude"
                                        LatLon.Latitude = CSng(Val(reader.Value))
                                End Select
                            Case XmlNodeType.EndElement
                                If reader.Name = "candidate" Then
                                    Candidate.Add(LatLon)
                                End If
                        End Select
                    End While

                Catch ex As XmlException
                    ' A malformed response or a failed request shows the message and abandons the
                    ' whole search, including any pass that has not run yet.
                    MsgBox(ex.Message)
                    Exit Sub
                Finally
                    reader.Close()
                End Try
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            Finally

            End Try

            If j = 0 And Candidate.Count > 0 Then
                Exit For
            End If
       Next j

        Dim idx As Integer = TabControl.SelectedIndex
        ' The reference point is the centre of the map on the selected tab, converted back to
        ' latitude and longitude. It is used to choose among several matches.
        Dim O_Point As New strLatLon(Get_Reverse_XY(ScrData(idx).Get_CenterPoint, MapData.Map))      '他の座標点

        Select Case Candidate.Count
            Case 0
                MsgBox("見つかりませんでした。", MsgBoxStyle.Exclamation)
            Case Else
                Dim minDist As Single = 0
                Dim minP As New strLatLon
                Dim P As strLatLon
                Dim dist As Single
                ' Keeps the candidate closest to the current view. For example, with distances
                ' 3.2, 1.5 and 2.0 the first is taken as the start, the second replaces it, and
                ' the third does not, so the map jumps to the second.
                For i As Integer = 0 To Candidate.Count - 1
                    P = CType(Candidate(i), strLatLon)

                    dist = Distance_Ido_Kedo(P, O_Point)
                    If i = 0 Then
                        minDist = dist
                        minP = P
                    ElseIf dist < minDist Then
                        minDist = dist
                        minP = P
                    End If
                Next

                JumpPoint(minP)

        End Select

    End Sub

    Private Sub txtSearchBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtSearchBox.KeyPress
        ' Pressing Enter in the search box runs the search. Marking the key handled stops the
        ' carriage return from reaching the text box.
        If e.KeyChar = vbCr Then
            btnSearch.PerformClick()
            e.Handled = True
        End If

    End Sub

    Private Sub mnuArrangeOtherScreen_Click(sender As Object, e As EventArgs) Handles mnuArrangeOtherScreen.Click
        ' The tag silences the redraw handlers while screen linking is turned on for a single
        ' call, which lines the other screens up with the selected one, and then turned off again.
        Me.Tag = "OFF"
        mnuScreenLink.Checked = True
        picMapScreenLink(TabControl.SelectedIndex)
        mnuScreenLink.Checked = False
        Me.Tag = ""
    End Sub

    Private Sub mnuAddMark_Click(sender As Object, e As EventArgs) Handles mnuAddMark.Click
        Dim dlg As New frmMark
        Dim m As Mark_Info
        ' A new mark starts at the last clicked position with an empty name, and the dialog may
        ' change both.
        m.latlon = ClickLatLon
        m.name = ""
        If dlg.ShowDialog(m) = Windows.Forms.DialogResult.OK Then
            m = dlg.getResult()

            ' The array is grown to exactly Mark_n + 1 elements and the new mark goes in the last
            ' slot. For example, with Mark_n = 2 the indices become 0..2, slot 2 is filled, and
            ' Mark_n becomes 3.
            ReDim Preserve MarkList(Mark_n)
            MarkList(Mark_n) = m
            Mark_n += 1
            printAllMaps()
        End If
        dlg.Dispose()

    End Sub

    Private Sub JumpPoint(ByVal P As strLatLon)
        '緯度経度で指定した位置を表示

        Dim P1 As New Drawing.PointF
        Dim P2 As New Drawing.PointF
        ' Half-widths of the view are given in minutes and divided by 60. Around X = 139.7 the
        ' view spans about 139.6917 to 139.7083, a total of 1/60 across and 0.6/60 = 0.01 high,
        ' before conversion to map coordinates.
        Dim dx As Single = 0.5
        Dim dy As Single = 0.3

        Dim P0 As PointF = P.toPointF
        'P1　表示範囲の最小点
        P1 = P0
        P1.X = P0.X - dx / 60
        P1.Y = P0.Y - dy / 60
        P1 = Get_Converted_XY(P1, MapData.Map)

        'P2　表示範囲の最大点
        P2 = P0
        P2.X = P0.X + dx / 60
        P2.Y = P0.Y + dy / 60
        P2 = Get_Converted_XY(P2, MapData.Map)

        Dim idx As Integer = TabControl.SelectedIndex

        'すべての地図を移動する
        If mnuScreenLink.Checked Then
            For i As Integer = 0 To 3
                ScrData(i).ScrView = Get_Circumscribed_Rectangle(P1, P2)
            Next i
            '地図を描く。
            printAllMaps()

        Else
            ScrData(idx).ScrView = Get_Circumscribed_Rectangle(P1, P2)
            printMap(picMap(idx), ScrData(idx), True, "")

        End If

    End Sub

    Private Sub mnuMarkJump_Click(sender As Object, e As EventArgs) Handles mnuMarkJump.Click
        '指定した目印にジャンプ
        If Mark_n = 0 Then
            MsgBox("目印が設定されていません。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim dlg As New frmMarkJump
        If dlg.ShowDialog(MarkList, Mark_n) = Windows.Forms.DialogResult.OK Then
            ' The dialog returns an index into MarkList, and that mark's position becomes the new
            ' view centre.
            JumpPoint(MarkList(dlg.getResult).latlon)
        End If

        dlg.Dispose()

    End Sub

    Private Sub mnuEditMark_Click(sender As Object, e As EventArgs) Handles mnuEditMark.Click
        Dim dlg As New frmMark
        ' NearMark selects the mark being edited. The edited copy replaces it only when the dialog
        ' returns OK.
        If dlg.ShowDialog(MarkList(NearMark)) = Windows.Forms.DialogResult.OK Then
            MarkList(NearMark) = dlg.getResult()
            printAllMaps()
        End If
        dlg.Dispose()
    End Sub

    Private Sub mnuDeleteMark_Click(sender As Object, e As EventArgs) Handles mnuDeleteMark.Click
        Dim ans As MsgBoxResult = MsgBox(MarkList(NearMark).name & "を削除します。", MsgBoxStyle.YesNo)
        If ans = MsgBoxResult.Yes Then
            ' Each later mark moves one slot down over the deleted one, and the array keeps its
            ' length, so only Mark_n marks the end. For example, NearMark = 1 and Mark_n = 4
            ' copies 2 to 1 and 3 to 2, and Mark_n becomes 3.
            For i As Integer = NearMark + 1 To Mark_n - 1
                MarkList(i - 1) = MarkList(i)
            Next i
            Mark_n = Mark_n - 1

            printAllMaps()
        End If

    End Sub

    Private Sub 目印削除DToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 目印削除DToolStripMenuItem.Click
        If Mark_n = 0 Then
            MsgBox("目印が設定されていません。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim dlg As New frmMarkDelete
        If dlg.ShowDialog(MarkList, Mark_n) = Windows.Forms.DialogResult.OK Then
            ' The dialog compacts MarkList itself and returns the new count of remaining marks.
            Mark_n = dlg.getResults(MarkList)
        End If

        dlg.Dispose()

        ' Redraws even when the dialog was cancelled.
        printAllMaps()
    End Sub

    Private Sub mnuOpenMarkFile_Click(sender As Object, e As EventArgs) Handles mnuOpenMarkFile.Click
        Dim dlg As New OpenFileDialog()

        ' The dialog reopens at the last mark file used, split into its folder and name.
        dlg.FileName = Path.GetFileName(My.Settings.LastAccessKMKfilePath)
        dlg.InitialDirectory = Path.GetDirectoryName(My.Settings.LastAccessKMKfilePath)
        dlg.Filter = "目印ファイル(*.kmk)|*.kmk"
        dlg.Title = "目印ファイルを選択してください"
        dlg.RestoreDirectory = True

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' ReadMarkFile changes MarkList and Mark_n directly, so both are copied first and put
            ' back if reading fails. The remembered path is updated only on success.
            Dim Mark_n_SAVE As Integer = Mark_n             'キャンセルした場合用に目印情報を記録しておく。
            Dim CpyMarkList() As Mark_Info = CType(MarkList.Clone, Mark_Info())

            If ReadMarkFile(dlg.FileName) Then
                My.Settings.LastAccessKMKfilePath = dlg.FileName
                printAllMaps()

            Else
                Mark_n = Mark_n_SAVE
                MarkList = CType(CpyMarkList.Clone, Mark_Info())
            End If
        End If

    End Sub

    Private Sub mnuSaveMarkFile_Click(sender As Object, e As EventArgs) Handles mnuSaveMarkFile.Click

        Dim dlg As New SaveFileDialog()

        dlg.FileName = Path.GetFileName(My.Settings.LastAccessKMKfilePath)
        dlg.InitialDirectory = Path.GetDirectoryName(My.Settings.LastAccessKMKfilePath)
        dlg.Filter = "目印ファイル(*.kmk)|*.kmk"
        dlg.Title = "保存先の目印ファイルを指定してください"
        dlg.RestoreDirectory = True

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The last-used path is remembered only after the save reports success.
            If saveMarkFile(dlg.FileName) Then
                My.Settings.LastAccessKMKfilePath = dlg.FileName
            End If
        End If

    End Sub

    Private Sub mnuSavePicture_Click(sender As Object, e As EventArgs) Handles mnuSavePicture.Click
        Dim dlg As New SaveFileDialog()

        Dim MyPicFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)

        dlg.FileName = ""
        dlg.InitialDirectory = MyPicFolder
        dlg.Filter = "pngファイル(*.png)|*.png|" & _
                   "jpgファイル(*.jpg;*.jpeg)|*.jpg;*.jpeg|" & _
                   "bmpファイル(*.bmp)|*.bmp|" & _
                   "gifファイル(*.gif)|*.gif"
        dlg.Title = "保存先の画像ファイルを指定してください"
        dlg.RestoreDirectory = True
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Try
                ' The upper-cased extension of the chosen name selects the encoder, so ".Jpeg" and
                ' ".jpeg" both save as JPEG.
                Dim ExtName As String = UCase(System.IO.Path.GetExtension(dlg.FileName))
                Dim Imagef As System.Drawing.Imaging.ImageFormat
                Select Case ExtName
                    Case ".BMP" : Imagef = System.Drawing.Imaging.ImageFormat.Bmp
                    Case ".JPG", ".JPEG" : Imagef = System.Drawing.Imaging.ImageFormat.Jpeg
                    Case ".GIF" : Imagef = System.Drawing.Imaging.ImageFormat.Gif
                    Case ".PNG" : Imagef = System.Drawing.Imaging.ImageFormat.Png
                End Select
                ' Uses the same composite image as the clipboard copy. Using disposes it after
                ' saving, and any failure is shown as a message.
                Using bmp As Bitmap = getScrenBitMap(True)
                    bmp.Save(dlg.FileName, Imagef)
                End Using
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    Private Sub mnuMapLegend_CheckedChanged(sender As Object, e As EventArgs) Handles mnuMapLegend.CheckedChanged
        ' Skipped while the tag is "OFF", so programmatic changes to the check neither open nor
        ' close the legend.
        If Me.Tag = "OFF" Then Exit Sub
        If Not mnuMapLegend.Checked Then
            Dim fr As Form
            ' Unchecking closes every owned legend window. Checking opens a new modeless legend
            ' owned by this form, which is how the close loop finds it.
            For Each fr In Me.OwnedForms
                If TypeOf fr Is frmMapLegend Then
                    fr.Close()
                End If
            Next
        Else
            Dim dlg As New frmMapLegend
            dlg.LegendFolder = LegendFolder
            dlg.Show(Me)
        End If
    End Sub

    Private Sub mnuOption_Click(sender As Object, e As EventArgs) Handles mnuOption.Click

        ' The old era print type is kept so the age combo boxes are rebuilt only when the settings
        ' dialog changed it.
        Dim oldEraPrintType As Integer = My.Settings.EraPrintType
        Dim Dlg As Form
        Dlg = New frmSettings()

        If Dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            'EraPrintTypeが変更された場合にコンボボックスの表示項目を設定し直す。
            If oldEraPrintType <> My.Settings.EraPrintType Then
                ' For each of the four screens, the data set selected in its combo box identifies
                ' its age list. Every entry is replaced in place at the same index with a new year
                ' label, so the number and order of items stay the same.
                For idx As Integer = 0 To 3
                    Dim dataSetItem As clsMyComboBoxItem = CType(cboMapDataSet(idx).SelectedItem, clsMyComboBoxItem)
                    Dim kjmapDataSetInfo As strkjmapDataSetList_info
                    kjmapDataSetInfo = CType(kjmapDataSet(dataSetItem.Id), strkjmapDataSetList_info)
                    For nn As Integer = 0 To kjmapDataSetInfo.AgeDataSet.Count - 1
                        Dim cboMapItemdataAge As strkjmapDataSetAge_Info
                        cboMapItemdataAge = CType(kjmapDataSetInfo.AgeDataSet(nn), strkjmapDataSetAge_Info)
                        Dim year As String = clsGeneric.get_DataYear(cboMapItemdataAge.StartYear, cboMapItemdataAge.EndYear)

                        cboMapDataSetAge(idx).Items(nn) = New clsMyComboBoxItem(cboMapItemdataAge.FolderName, year)

                    Next nn

                Next idx
            End If

            printAllMaps()

        End If
    End Sub

    Private Sub mnuKmzFileOut_Click(sender As Object, e As EventArgs) Handles mnuKmzFileOut.Click
        ' KMZ output works only in single-screen mode because it exports screen 0's view, tile map
        ' and data set.
        If rbOneScreeen.Checked = False Then
            MsgBox("KMZファイル出力の際は1画面表示にして下さい。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim dlg As New frmKMZfileOut
        Dim kjmapDataSetInfo As strkjmapDataSetList_info
        kjmapDataSetInfo = CType(kjmapDataSet(ScrData(0).KJTile.TileMapID), strkjmapDataSetList_info)

        dlg.ShowDialog(Me, picMap(0), MapData, ScrData(0), kjmapDataSetInfo, TileMap)
        dlg.Dispose()

    End Sub

    Private Sub mnuOpenKML_Click(sender As Object, e As EventArgs) Handles mnuOpenKML.Click, mnuKMLView.Click
        '他のフォーマットからのデータ取り込み

        Dim dlg As New frmDrawData

        ' The dialog works on DrawDataArrayList, and the maps are redrawn afterwards to show any
        ' changes.
        dlg.ShowDialog(Me, DrawDataArrayList)
        dlg.Dispose()
        printAllMaps()

    End Sub


    ''' <summary>
    ''' Every change of the contrast slider triggers a full redraw.
    ''' </summary>
    Private Sub TrackBarContrast_ValueChanged(sender As Object, e As EventArgs) Handles TrackBarContrast.ValueChanged
        'コントラストの変更　完了時に反映する
        printAllMaps()

    End Sub

    Private Sub StatusStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles StatusStrip1.ItemClicked

    End Sub

    Private Sub mnuHelpWeb_Click(sender As Object, e As EventArgs) Handles mnuHelpWeb.Click
        ' Webのヘルプの起動
        Process.Start("http://www.mapsite.example/kjmap/help.html")

    End Sub

    Private Sub mnuDataVersionCheck_Click(sender As Object, e As EventArgs) Handles mnuDataVersionCheck.Click
        Dim WC As New clsWebClient   'WebClient
        Try
            'ネットのバージョンを読む
            Dim netVn As Integer = CType(Val(WC.DownloadString(kjmapdataUrl & "dataversion.txt")), Integer)

            'ローカルのバージョンを読む。
            Dim LocalVn As Integer = ReadDataVersion()

            If LocalVn < netVn Then
                'ネットの方が新しい場合
                Dim res As MsgBoxResult = MsgBox("新しいタイルマップデータがあります。更新すると、「今昔マップ3」を再起動します。", MsgBoxStyle.YesNoCancel)
                If res = MsgBoxResult.Yes Then

                    Dim LocFile As String = DataFolder & "\tilemapdata.xml"
                    ' If either data file fails to download, the update stops before the version
                    ' is written, so the next check offers the update again.
                    If Not clsGeneric.Check_and_Download_File(LocFile, kjmapdataUrl & "tilemapdata.xml", True) Then Exit Try

                    LocFile = DataFolder & "\kjmapdata.js"
                    If Not clsGeneric.Check_and_Download_File(LocFile, kjmapdataUrl & "kjmapdata.js", True) Then Exit Try

                    LocalVn = netVn
                    ' The local version is recorded only after both files are in place, and then
                    ' the application restarts to load them.
                    WriteDataVersion(LocalVn)

                    Application.Restart()
                    Exit Try
                Else
                    Exit Try
                End If

            Else
                '今のデータは最新です。
                MsgBox("現在のタイルマップデータは最新です。")
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Reached after every path, including the error message, so the web client is always
        ' disposed.
        WC.Dispose()

    End Sub

    Private Function getExifProperty(FileName As String, ByRef thumbBmp As Bitmap) As strExifProperty
        'jpgファイルからExifデータを取り出す
        Dim bmp As System.Drawing.Bitmap
        ' The function name is used as the result variable. If the file cannot be opened as an
        ' image, the result has GPSflag False and the other fields are left unset.
        Try
            bmp = New Bitmap(FileName)

        Catch ex As Exception
            getExifProperty.GPSflag = False
            Return getExifProperty
        End Try

        'すべてのプロパティIDの取得
        Dim propItems() As Integer = bmp.PropertyIdList
        ' Set before any multi-byte value is decoded, because the Orientation read and
        ' BytetoRational both depend on it.
        exifBigEndian = isBigEndianExif(FileName)

        getExifProperty.Size = bmp.Size

        '日付時刻を取得
        Dim idx As Integer = Array.IndexOf(propItems, 36867)
        If idx = -1 Then
            getExifProperty.time = Nothing
        Else
            Dim propItem As Imaging.PropertyItem = bmp.PropertyItems(idx)
            Dim s As String = ASCtoStr(propItem.Value)
            ' A date text that does not match this exact pattern leaves the time empty.
            Dim dtm As DateTime
            If DateTime.TryParseExact(s, "yyyy:MM:dd HH:mm:ss", Nothing, Globalization.DateTimeStyles.None, dtm) Then getExifProperty.time = dtm

        End If


        'メーカー名
        idx = Array.IndexOf(propItems, 271)
        If idx = -1 Then
            getExifProperty.MakerName = ""
        Else
            Dim propItem As Imaging.PropertyItem = bmp.PropertyItems(idx)
            getExifProperty.MakerName = ASCtoStr(propItem.Value)
        End If

        'モデル名
        idx = Array.IndexOf(propItems, 272)
        If idx = -1 Then
            getExifProperty.ModelName = ""
        Else
            Dim propItem As Imaging.PropertyItem = bmp.PropertyItems(idx)
            getExifProperty.ModelName = ASCtoStr(propItem.Value)
        End If

        'Orientation
        idx = Array.IndexOf(propItems, 274)
        If idx = -1 Then
            getExifProperty.Orientation = 1
        Else
            Dim propItem As Imaging.PropertyItem = bmp.PropertyItems(idx)
            ' Two-byte value. In big-endian order, bytes 0 and 6 give 0 * 256 + 6 = 6. Otherwise
            ' BitConverter reads the bytes in little-endian order.
            getExifProperty.Orientation = If(exifBigEndian, CShort(propItem.Value(0) * 256 + propItem.Value(1)), BitConverter.ToInt16(propItem.Value, 0))
        End If

        '北緯南緯
        Dim NorthOrSouth As String = ""
        ' Reads the north/south letter, then the degree, minute and second rationals from the
        ' paired tag. For example, 35, 30 and 36 give 35 + 0.5 + 0.01 = 35.51, which is negated
        ' when the letter is "S".
        idx = Array.IndexOf(propItems, 1)
        If idx = -1 Then
            getExifProperty.GPSflag = False

        Else
            getExifProperty.GPSflag = True
            Dim propItem As Imaging.PropertyItem = bmp.PropertyItems(idx)
            NorthOrSouth = ASCtoStr(propItem.Value)

            '緯度
            Dim prop_ido As Imaging.PropertyItem = bmp.PropertyItems(Array.IndexOf(propItems, 2))
            Dim do0 As Single = BytetoRational(prop_ido.Value, 0)
            Dim ho0 As Single = BytetoRational(prop_ido.Value, 8)
            Dim byo0 As Single = BytetoRational(prop_ido.Value, 16)
            getExifProperty.LatLon.Latitude = do0 + ho0 / 60 + byo0 / 3600

            If NorthOrSouth = "S" Then
                getExifProperty.LatLon.Latitude = -getExifProperty.LatLon.Latitude
            End If
        End If

        '東経西経
        Dim EastOrWest As String = ""
        ' The longitude step overwrites GPSflag again, so the final flag reflects whether the
        ' east/west tag exists. "W" negates the value in the same way as "S" does for latitude.
        idx = Array.IndexOf(propItems, 3)
        If idx = -1 Then
            getExifProperty.GPSflag = False
        Else
            getExifProperty.GPSflag = True
            Dim propItem As Imaging.PropertyItem = bmp.PropertyItems(idx)
            EastOrWest = ASCtoStr(propItem.Value)
            Dim prop_kedo As Imaging.PropertyItem = bmp.PropertyItems(Array.IndexOf(propItems, 4))

            Dim do0 As Single = BytetoRational(prop_kedo.Value, 0)
            Dim ho0 As Single = BytetoRational(prop_kedo.Value, 8)
            Dim byo0 As Single = BytetoRational(prop_kedo.Value, 16)
            getExifProperty.LatLon.Longitude = do0 + ho0 / 60 + byo0 / 3600

            If EastOrWest = "W" Then
                getExifProperty.LatLon.Longitude = -getExifProperty.LatLon.Longitude
            End If
        End If

        '標高
        idx = Array.IndexOf(propItems, 6)
        If idx = -1 Then
            ' -9999 marks a missing altitude or direction.
            getExifProperty.Altitude = -9999
        Else
            Dim propItem As Imaging.PropertyItem = bmp.PropertyItems(idx)
            getExifProperty.Altitude = BytetoRational(propItem.Value, 0)
        End If

        '進行方向
        idx = Array.IndexOf(propItems, 16)
        If idx = -1 Then
            getExifProperty.Direction = -9999
        Else
            Dim propItem As Imaging.PropertyItem = bmp.PropertyItems(idx)
            ' A direction is stored only when both the tag checked just above and the value tag
            ' read here are present.
            idx = Array.IndexOf(propItems, 17)
            If idx = -1 Then
                getExifProperty.Direction = -9999
            Else
                propItem = bmp.PropertyItems(idx)
                getExifProperty.Direction = BytetoRational(propItem.Value, 0)
            End If
        End If

        ' A thumbnail is made only for photos with position data, and only before the full bitmap
        ' is disposed.
        If getExifProperty.GPSflag = True Then
            thumbBmp = getThumbBMP(bmp)
        End If

        bmp.Dispose()

    End Function

    Private Function getThumbBMP(ByRef bmp As System.Drawing.Bitmap) As System.Drawing.Bitmap
        Dim tSize As Size
        ' Scales the longer side to thumbS and keeps the aspect ratio. For example, with thumbS =
        ' 100, a 4000×3000 image gives 100×75 and a 3000×4000 image gives 75×100.
        If bmp.Size.Width < bmp.Size.Height Then
            tSize = New Size(CInt(bmp.Size.Width * (thumbS / bmp.Size.Height)), thumbS)
        Else
            tSize = New Size(thumbS, CInt(bmp.Size.Height * (thumbS / bmp.Size.Width)))
        End If
        getThumbBMP = New Bitmap(bmp, tSize.Width, tSize.Height)
    End Function

    Private Function ASCtoStr(ByVal bytes() As Byte) As String
        '値の文字化
        ASCtoStr = ""
        ' Drops every zero byte, so a null-terminated value such as "N" followed by a zero comes
        ' back as just "N".
        For Each a As Byte In bytes
            If a <> 0 Then
                ASCtoStr = ASCtoStr & Chr(a)
            End If
        Next
    End Function

    ''' <summary>
    ''' True while getExifProperty reads values that come in big-endian order: Mono's libgdiplus
    ''' hands PropertyItem values over in the file's byte order, GDI+ always in little-endian.
    ''' </summary>
    Private exifBigEndian As Boolean

    ''' <summary>
    ''' Under Mono, whether the file's Exif block is big-endian: its TIFF header after "Exif"
    ''' and two zero bytes starts with "MM" (big-endian) or "II" (little-endian).
    ''' </summary>
    Private Function isBigEndianExif(FileName As String) As Boolean
        ' Outside Mono this is always False, so the little-endian path is used.
        If Type.GetType("Mono.Runtime") Is Nothing Then Return False
        ' Only the first 64 KiB are searched, so an Exif marker placed later is not found and the
        ' file is treated as little-endian.
        Dim head(65535) As Byte
        Using fs As New FileStream(FileName, FileMode.Open, FileAccess.Read)
            fs.Read(head, 0, head.Length)
        End Using
        ' ASCII decoding gives one character per byte, so the string index found here is also the
        ' byte index. Offset i + 6 is the first byte after "Exif" and the two zero bytes.
        Dim i As Integer = System.Text.Encoding.ASCII.GetString(head).IndexOf("Exif" & vbNullChar & vbNullChar)
        Return i >= 0 AndAlso head(i + 6) = AscW("M"c)
    End Function

    ''' <summary>
    ''' Reads a 32-bit numerator at ofs and denominator at ofs+4 and returns their ratio.
    ''' Example: 3050 over 100 gives 30.5.
    ''' </summary>
    Private Function BytetoRational(ByVal val() As Byte, ofs As Integer) As Single
        If exifBigEndian Then
            ' Each four-byte half is reversed, so the little-endian reads below see the correct
            ' numerator and denominator, and ofs is reset because the new array starts at the
            ' value.
            val = New Byte() {val(ofs + 3), val(ofs + 2), val(ofs + 1), val(ofs), val(ofs + 7), val(ofs + 6), val(ofs + 5), val(ofs + 4)}
            ofs = 0
        End If
        Dim numerator As Single = BitConverter.ToInt32(val, ofs)
        Dim denominator As Single = BitConverter.ToInt32(val, ofs + 4)
        BytetoRational = numerator / denominator
    End Function

    Private Sub sortDragDropFiles(ByRef fileNameList() As String, jpgScrNum As Integer)
        'ドラッグアンドドロップされたファイルの振り分け処理
        Dim jpgList As New ArrayList
        Dim gpxList As New ArrayList
        Dim kmlList As New ArrayList
        For n As Integer = 0 To fileNameList.Length - 1
            ' Files are sorted by upper-cased extension, and any other type is ignored without a
            ' message.
            Select Case UCase(System.IO.Path.GetExtension(fileNameList(n)))
                Case ".JPG", ".JPEG"
                    jpgList.Add(fileNameList(n))
                Case ".GPX"
                    gpxList.Add(fileNameList(n))
                Case ".KML", ".KMZ"
                    kmlList.Add(fileNameList(n))
            End Select
        Next

        ' The warning appears only when none of the dropped files has a supported type.
        If jpgList.Count = 0 And gpxList.Count = 0 And kmlList.Count = 0 Then
            MsgBox("読み込めるファイルがありません。", vbExclamation, AppTitle)
        End If

        ' JPEG files go to the screen they were dropped on, and are handled before GPX and then
        ' KML/KMZ files.
        If jpgList.Count > 0 Then
            Dim jpgFileNameList() As String = CType(jpgList.ToArray(GetType(String)), String())
            getJpegFileData(jpgFileNameList, jpgScrNum)
        End If

        If gpxList.Count > 0 Then
            getGPXFileData(gpxList)
        End If

        If kmlList.Count > 0 Then
            getKMZFileData(kmlList)
        End If

    End Sub

    Private Sub picMap_DragEnter(sender As Object, e As DragEventArgs)
        'ファイルがドラッグされた場合、カーソルの形にファイルをコピーできることを表示する
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Accepts any file drop here, and the extensions are checked only after the drop.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None  '受け付けない
        End If

    End Sub

    Private Sub picMap_DragDrop(sender As Object, e As DragEventArgs)
        'ドロップされたファイルの配分
        Dim jpgScrNum As Integer = sender.tag
        Dim FileList() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        sortDragDropFiles(FileList, jpgScrNum)

    End Sub
    Private Sub getKMZFileData(files As ArrayList)
        'kmzファイルの追加による再描写

        Dim wkKMZ As New clsKML
        Dim ComDataCnt As Integer = 0

        Cursor.Current = Cursors.WaitCursor

        For i As Integer = 0 To files.Count - 1

            Dim wkKMLdata() As kjmap_DrawData_Info
            ' Each file that parses is added as a visible draw-data entry named after the file,
            ' and files that fail are only left out of the count.
            If wkKMZ.Get_KMLFile(CType(files(i), String), wkKMLdata) Then
                Dim M As DrawData_Info
                M.Data = wkKMLdata
                M.Visible = True
                M.FileName = Path.GetFileName(CType(files(i), String))
                DrawDataArrayList.Add(M)
                ComDataCnt += 1
            End If
        Next i

        '地図を描く。
        printAllMaps()

        Cursor.Current = Cursors.Default

        ' Reports how many files were tried and how many were read, so failures show as a gap
        ' between the two numbers.
        Dim strMsg As String = "処理したKMZ/KMLファイル数:" & files.Count.ToString & vbCrLf
        strMsg = strMsg & "読み込めたKMZ/KMLファイル数:" & ComDataCnt.ToString & vbCrLf
        MsgBox(strMsg, , AppTitle)


    End Sub

End Class
