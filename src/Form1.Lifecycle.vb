Imports System.Text.RegularExpressions

Partial Public Class Form1

    ''' <summary>
    ''' Load builds everything in a fixed order: data folders, data file check, dataset list, tile
    ''' list, screen controls, combo contents, screen state, then the first paint. Me.Tag stays
    ''' "OFF" until just before that paint, marking the setup phase for any code that reads it.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Tag = "OFF"
        mousePointingSituation = mousePointingSituations.up

        'データフォルダ
        DataFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "kjmap3")
        TileMapFolder = IO.Path.Combine(DataFolder, "TileMap")
        LegendFolder = IO.Path.Combine(DataFolder, "Legend")
        kjmapdataUrl = "http://mapsite.example/kjmap3/data/"

        ' When the data check fails, LoadingCloseF makes FormClosing skip saving settings. Exit
        ' Sub is needed because Close does not end this handler.
        If CheckKjmapDataFile() = False Then
            LoadingCloseF = True
            Me.Close()
            Exit Sub
        End If

        ReadKjmapData()

        'タイル地図データ
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(tilemapXML_info))
        Dim reader As New IO.StreamReader(DataFolder & "\tilemapdata.xml", New System.Text.UTF8Encoding(False))
        Dim df As tilemapXML_info = CType(serializer.Deserialize(reader), tilemapXML_info)
        reader.Close()
        ' Every tile set in the XML is registered before any combo or screen asks TileMap for it.
        For n As Integer = 0 To df.TileMapData.Length - 1
            TileMap.AddTileMap(df.TileMapData(n))
        Next
        TileMap.tmpFolderName = TileMapFolder
        ' A saved dataset ID that is no longer in the data falls back to the first one in file
        ' order. This needs at least one dataset line.
        If kjmapDataSet.ContainsKey(My.Settings.LastUsedDetaset) = False Then My.Settings.LastUsedDetaset = DatasetOrder(0)

        MakeScreenControls()

        '写真のディレクションマーカー（マーカーサイズの1/100単位、北向き）
        DirMarker = New Point() {New Point(0, -100), New Point(45, -20), New Point(45, 45), New Point(-45, 45), New Point(-45, -20)}
        ' MarkList starts with one slot while Mark_n counts zero marks, so Mark_n, not the array
        ' length, gives the number of marks.
        ReDim MarkList(0)
        Mark_n = 0

        'データセット一覧（0-3:今昔マップのデータセット、4-7:背景地図）
        Dim IDList() As strID_TagList_info = TileMap.getTileMapIDlist()
        ' Combos 0-3 get the historic datasets in file order. Each pane's background combo n + 4
        ' gets every tile map ID with its tag.
        For n As Integer = 0 To 3
            For Each id As String In DatasetOrder
                Dim st As strkjmapDataSetList_info = kjmapDataSet(id)
                cboMapDataSet(n).Items.Add(New clsMyComboBoxItem(id, st.name))
            Next
            For Each tg As strID_TagList_info In IDList
                cboMapDataSet(n + 4).Items.Add(New clsMyComboBoxItem(tg.ID, tg.Tag))
            Next
        Next

        rbFourScreen.Checked = True
        _tabPageManager = New TabPageManager(TabControl)
        picMapImageOperation = New clsPictureBoxDragOrWheelImageChange(picMap(0))
        MapData = New clsMapData
        ' ResizeScreen, initScrData and setScrDataSettoControl run in this order, after MapData
        ' exists, so the controls are filled from ScrData only after initScrData has run.
        ResizeScreen()
        initScrData()
        setScrDataSettoControl()
        ' This handler is attached only after the screens and controls exist, so it cannot run
        ' earlier in Load.
        AddHandler mnuScreenLink.CheckedChanged, AddressOf mnuScreenLink_CheckedChanged
        Me.Tag = ""
        printAllMaps()
    End Sub

    ''' <summary>
    ''' kjmapdata.js を読む。１行に１つの呼び出し：dataset(ID,名前,緯度,経度) / age(フォルダ,開始年,終了年,縮尺) /
    ''' sheet(図名,北緯,西経,南緯,東経,注記)。age と sheet は直前の dataset、age に属する。
    ''' </summary>
    Private Sub ReadKjmapData()
        ' Datasets are keyed by ID in a Hashtable. A repeated ID replaces the stored entry but is
        ' still added to order twice.
        kjmapDataSet = New Hashtable
        Dim order As New ArrayList
        Dim ds As strkjmapDataSetList_info, age As strkjmapDataSetAge_Info
        For Each line As String In IO.File.ReadAllLines(DataFolder & "\kjmapdata.js", System.Text.Encoding.UTF8)
            ' A line counts only in the form name(args); with the semicolon. For example,
            ' dataset("x","Y",35,139); gives the name dataset and the args "x","Y",35,139. Other
            ' lines are skipped.
            Dim m As Match = Regex.Match(line, "^\s*(\w+)\((.*)\);")
            If m.Success = False Then Continue For
            Dim a As New ArrayList
            ' Each argument is either a quoted string without its quotes or an unquoted run up to
            ' the next comma, trimmed. So "a b", 12 ,x gives a b, 12 and x. An empty field makes
            ' no element, so the later indexes shift.
            For Each am As Match In Regex.Matches(m.Groups(2).Value, """([^""]*)""|([^,\s][^,]*)")
                a.Add(If(am.Groups(1).Success, am.Groups(1).Value, am.Groups(2).Value.Trim))
            Next
            Select Case m.Groups(1).Value
                Case "dataset"
                    ds = New strkjmapDataSetList_info
                    ds.folderName = a(0)
                    ds.name = a(1)
                    ' Val gives 0 for text that is not a number, so a bad coordinate becomes 0
                    ' rather than an error.
                    ds.centerLatLon = New strLatLon(CSng(Val(a(2))), CSng(Val(a(3))))
                    ds.useMapType = New ArrayList
                    ds.AgeDataSet = New ArrayList
                    ' The stored entry shares ds's AgeDataSet list, so age lines read after this
                    ' still reach it.
                    kjmapDataSet(ds.folderName) = ds
                    order.Add(ds.folderName)
                Case "age"
                    age = New strkjmapDataSetAge_Info
                    age.FolderName = a(0)
                    age.StartYear = CInt(Val(a(1)))
                    age.EndYear = CInt(Val(a(2)))
                    age.Scale = a(3)
                    age.MapList = New ArrayList
                    ' An age line before any dataset line throws here, because ds.AgeDataSet is
                    ' not set yet.
                    ds.AgeDataSet.Add(age)
                Case "sheet"
                    Dim sh As strMapList_Info
                    sh.name = a(0)
                    sh.LatLonBox = New strLatLonBox(New strLatLon(CSng(Val(a(1))), CSng(Val(a(2)))), New strLatLon(CSng(Val(a(3))), CSng(Val(a(4)))))
                    sh.note = a(5)
                    ' Sheets attach to the last age read, through the MapList it shares with the
                    ' stored entry. A sheet with fewer than six arguments throws on a(5).
                    age.MapList.Add(sh)
            End Select
        Next
        ' The Hashtable keeps no order, so DatasetOrder is what keeps the file order for the
        ' combos and the fallback.
        DatasetOrder = CType(order.ToArray(GetType(String)), String())
    End Sub

    ''' <summary>
    ''' スクリーンごとのコントロールを作る。0-3は今昔マップ、4-7は同じスクリーンの背景地図。
    ''' </summary>
    Private Sub MakeScreenControls()
        ' Arrays sized 3 hold one item per pane. Those sized 7 hold entries 0-3 for each pane's
        ' historic map and 4-7 for the same pane's background.
        ReDim picMap(3), Timer(3), picMapInformationa(3), chkKjmapTransparentFlag(3)
        ReDim cboMapDataSet(7), cboMapDataSetAge(7), gbKJmap(7), chkKjmapVisible(7), tracBarKjmap(7), lbTomei(7), lbFuTomei(7)
        ReDim PlusMinusButton(7), btnCommenary(7), btnLegend(7)
        For n As Integer = 0 To 3
            ' Tag holds the pane index that the handlers and printMap use to pick the timer,
            ' ScrData and combos.
            picMap(n) = New PictureBox With {.Tag = n, .BackColor = Color.White, .AllowDrop = True, .Name = "picMap" & n}
            AddHandler picMap(n).GotFocus, AddressOf picMap_GotFocus
            AddHandler picMap(n).MouseLeave, AddressOf picMap_MouseLeave
            AddHandler picMap(n).MouseDown, AddressOf picMap_MouseDown
            AddHandler picMap(n).MouseMove, AddressOf picMap_MouseMove
            AddHandler picMap(n).MouseUp, AddressOf picMap_MouseUp
            AddHandler picMap(n).MouseWheel, AddressOf picMap_MouseWheel
            AddHandler picMap(n).PreviewKeyDown, AddressOf pic_PreviewKeyDown
            AddHandler picMap(n).DragEnter, AddressOf picMap_DragEnter
            AddHandler picMap(n).DragDrop, AddressOf picMap_DragDrop
            SplitContainer1.Panel2.Controls.Add(picMap(n))

            ' Each pane gets its own one-second timer carrying the same index in its Tag.
            Timer(n) = New Timer(components) With {.Interval = 1000, .Tag = n}
            AddHandler Timer(n).Tick, AddressOf Timer_Tick

            picMapInformationa(n) = New PictureBox With {.Visible = False, .BorderStyle = BorderStyle.FixedSingle}
            picMap(n).Controls.Add(picMapInformationa(n))
        Next
        Dim pages() As TabPage = {TabPage0, TabPage1, TabPage2, TabPage3}
        For n As Integer = 0 To 7
            ' Both groups for pane n Mod 4 share one tab page: historic on top at y 3 and
            ' background below at y 185. For example, n = 6 goes in the lower box on TabPage2.
            Dim y As Integer = If(n <= 3, 3, 185)
            gbKJmap(n) = New GroupBox With {.Text = If(n <= 3, "今昔マップ", "背景地図"), .Location = New Point(3, y), .Size = New Size(236, 178)}
            pages(n Mod 4).Controls.Add(gbKJmap(n))
            cboMapDataSet(n) = New ComboBoxEx With {.Tag = n, .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(6, 18), .Width = 222}
            cboMapDataSetAge(n) = New ComboBoxEx With {.Tag = n, .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(6, 46), .Width = 222}
            AddHandler cboMapDataSet(n).SelectedIndexChanged, AddressOf cboMapDataSet_SelectedIndexChanged
            AddHandler cboMapDataSetAge(n).SelectedIndexChanged, AddressOf cboMapDataSetAge_SelectedIndexChanged
            chkKjmapVisible(n) = New CheckBox With {.Tag = n, .Text = "表示", .Location = New Point(6, 74), .Width = 70}
            AddHandler chkKjmapVisible(n).CheckedChanged, AddressOf chkKjmap_CheckedChanged
            lbTomei(n) = New Label With {.Text = "透明", .Location = New Point(6, 108), .AutoSize = True}
            tracBarKjmap(n) = New TrackBar With {.Tag = n, .Minimum = 0, .Maximum = 100, .TickFrequency = 10, .Location = New Point(44, 100), .Width = 140}
            ' Trackbar moves go to the same handler as the check boxes.
            AddHandler tracBarKjmap(n).ValueChanged, AddressOf chkKjmap_CheckedChanged
            lbFuTomei(n) = New Label With {.Text = "不透明", .Location = New Point(186, 108), .AutoSize = True}
            btnCommenary(n) = New Button With {.Tag = n, .Text = "解説", .Location = New Point(6, 146), .Width = 80}
            AddHandler btnCommenary(n).Click, AddressOf btnCommentary_Click
            btnLegend(n) = New Button With {.Tag = n, .Text = "凡例", .Location = New Point(92, 146), .Width = 80}
            AddHandler btnLegend(n).Click, AddressOf btnLegend_Click
            gbKJmap(n).Controls.AddRange(New Control() {cboMapDataSet(n), cboMapDataSetAge(n), chkKjmapVisible(n), lbTomei(n), tracBarKjmap(n), lbFuTomei(n), btnCommenary(n), btnLegend(n)})
            If n <= 3 Then
                ' Only historic panes get a transparency box, so entries 4-7 of
                ' chkKjmapTransparentFlag stay Nothing.
                chkKjmapTransparentFlag(n) = New CheckBox With {.Tag = n, .Text = "透過", .Location = New Point(80, 74), .Width = 70}
                AddHandler chkKjmapTransparentFlag(n).CheckedChanged, AddressOf chkKjmap_CheckedChanged
                gbKJmap(n).Controls.Add(chkKjmapTransparentFlag(n))
            End If
            '拡大(0-3)・縮小(4-7)ボタン
            PlusMinusButton(n) = New Button With {.Tag = n, .Text = If(n <= 3, "+", "-"), .Size = New Size(28, 28), .Location = New Point(5, If(n <= 3, 50, 80))}
            AddHandler PlusMinusButton(n).Click, AddressOf PlusMinusButtonClick
            ' Each pane holds two buttons: + from n at y 50 and - from n + 4 at y 80.
            picMap(n Mod 4).Controls.Add(PlusMinusButton(n))
        Next
        lblFlash = New Label With {.Visible = False}
        TimeFlash = New Timer(components)
        AddHandler TimeFlash.Tick, AddressOf TimerFlash_Tick
        ' The glide timer ticks every 50 ms.
        DelayMovePrintTime = New Timer(components) With {.Interval = 50}
        AddHandler DelayMovePrintTime.Tick, AddressOf DelayMovePrintTime_Tick
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' After an aborted Load, settings are not saved.
        If LoadingCloseF Then Exit Sub
        ' Pane 0's historic dataset becomes the one used at the next start.
        My.Settings.LastUsedDetaset = ScrData(0).KJTile.TileMapID
        ' Mono は読んだだけの既定値を空で保存するため、すべての設定を一度代入してから保存する
        For Each p As System.Configuration.SettingsProperty In My.Settings.Properties
            My.Settings(p.Name) = My.Settings(p.Name)
        Next
        My.Settings.Save()
    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        '地図画像を保存しない設定ならタイルのキャッシュを消す
        If My.Settings.CacheFLag = False AndAlso IO.Directory.Exists(TileMapFolder) Then
            Try
                ' Any error while deleting is ignored, so a busy cache folder does not stop the
                ' form from closing.
                IO.Directory.Delete(TileMapFolder, True)
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
