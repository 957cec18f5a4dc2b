''' <summary>
''' Exports the current map view as a KMZ file. The dialog lists one checkbox per age dataset, plus
''' a final 地理院地図 entry, and all of them start ticked. On OK, each ticked entry is rendered through
''' the owner Form1's printMap, and its screen bitmap is saved as a numbered jpg in a temporary
''' folder. kmlOut then writes doc.kml, which pins every jpg to the screen's latitude/longitude box,
''' and the folder is zipped to the chosen file. The ShowDialog overload must be used, because it
''' supplies the picture box, map, screen and dataset state the other methods read, while
''' CloseCancelF lets btnOK_Click's failures keep the dialog open through FormClosing.
''' </summary>
Public Class frmKMZfileOut
    Dim CloseCancelF As Boolean
    Dim ScrData As Screen_info
    Dim MapData As clsMapData
    Dim picBox As PictureBox

    Dim kjdataset As strkjmapDataSetList_info

    Dim TileMap As clsTileMapService
    Private Sub frmKMZfileOut_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes reported with CloseReason.None are examined. When btnOK_Click has set
        ' CloseCancelF after a failure, that one close is cancelled and the flag is cleared, so a
        ' later close goes through.
        If e.CloseReason = CloseReason.None Then
            If CloseCancelF = True Then
                CloseCancelF = False
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        End If
    End Sub

    Public Overloads Function ShowDialog(ByRef owner As System.Windows.Forms.IWin32Window, ByRef _picBox As PictureBox, ByRef _MapData As clsMapData, ByRef _ScrData As Screen_info, ByRef _kjdataset As strkjmapDataSetList_info, ByRef _TileMap As clsTileMapService) As DialogResult

        picBox = _picBox
        ScrData = _ScrData

        TileMap = _TileMap
        kjdataset = _kjdataset

        MapData = _MapData
        '年別表示項目の作成（過去データはおおよそサイズ小さい順にしてある）
        chkDataAge.Items.Clear()
        Dim arr_TmList() As strTileMapData_Info
        arr_TmList = TileMap.getTileMapList_by_ID(ScrData.KJTile.TileMapID)
        ' Item i corresponds to AgeDataSet(i), which btnOK_Click relies on when it maps a checked
        ' index back to its folder name.
        For i As Integer = 0 To kjdataset.AgeDataSet.Count - 1
            Dim ad_s As strkjmapDataSetAge_Info = CType(kjdataset.AgeDataSet(i), strkjmapDataSetAge_Info)
            Dim year_string As String = clsGeneric.get_DataYear(ad_s.StartYear, ad_s.EndYear)
            chkDataAge.Items.Add(year_string)
            chkDataAge.SetItemChecked(i, True)
        Next
        ' The base map is appended last, at index AgeDataSet.Count; with three age datasets it is
        ' item 3, and btnOK_Click treats the last index as this entry.
        chkDataAge.Items.Add("地理院地図")
        chkDataAge.SetItemChecked(kjdataset.AgeDataSet.Count, True)
        Return MyBase.ShowDialog(owner)
    End Function

    ''' <summary>
    ''' 出力した年次毎のjpgを画面の範囲に貼るGroundOverlayのdoc.kmlをTPathに書く
    ''' </summary>
    Private Sub kmlOut(ByVal TPath As String, ByVal FN As String)
        '画面全体の範囲（地図座標は北がY小）を緯度経度にする
        Dim Rect As RectangleF = ScrData.ScrRectangle
        ' Get_Reverse_XY yields X as longitude and Y as latitude, as the LatLonBox below uses
        ' them; every overlay shares this one box because each jpg is a capture of the same
        ' screen.
        Dim NW As PointF = spatial.Get_Reverse_XY(New PointF(Rect.Left, Rect.Top), MapData.Map)
        Dim SE As PointF = spatial.Get_Reverse_XY(New PointF(Rect.Right, Rect.Bottom), MapData.Map)

        Dim xmlWSt As New System.Xml.XmlWriterSettings
        xmlWSt.Indent = True
        ' UTF8Encoding(False) writes UTF-8 without a byte order mark.
        xmlWSt.Encoding = New System.Text.UTF8Encoding(False)
        Using xWr As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(IO.Path.Combine(TPath, "doc.kml"), xmlWSt)
            xWr.WriteStartDocument()
            xWr.WriteStartElement("kml", "http://www.opengis.net/kml/2.2")
            xWr.WriteStartElement("Document")
            xWr.WriteElementString("name", IO.Path.GetFileNameWithoutExtension(FN))
            ' Indices follow the checklist rather than a running count, so each href matches the
            ' jpg btnOK_Click saved even when unticked entries leave gaps, such as out0.jpg
            ' followed by out2.jpg.
            For i As Integer = 0 To chkDataAge.Items.Count - 1
                If chkDataAge.GetItemChecked(i) Then
                    xWr.WriteStartElement("GroundOverlay")
                    xWr.WriteElementString("name", CStr(chkDataAge.Items.Item(i)))
                    xWr.WriteStartElement("Icon")
                    xWr.WriteElementString("href", IO.Path.GetFileNameWithoutExtension(FN) & i.ToString & ".jpg")
                    xWr.WriteEndElement()
                    xWr.WriteStartElement("LatLonBox")
                    ' XmlConvert gives culture-invariant numbers, so a decimal point is written
                    ' whatever the user's locale.
                    xWr.WriteElementString("north", System.Xml.XmlConvert.ToString(NW.Y))
                    xWr.WriteElementString("south", System.Xml.XmlConvert.ToString(SE.Y))
                    xWr.WriteElementString("east", System.Xml.XmlConvert.ToString(SE.X))
                    xWr.WriteElementString("west", System.Xml.XmlConvert.ToString(NW.X))
                    xWr.WriteEndElement()
                    xWr.WriteEndElement()
                End If
            Next
            xWr.WriteEndElement()
            xWr.WriteEndElement()
            xWr.WriteEndDocument()
        End Using
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Each validation failure sets CloseCancelF so FormClosing keeps the dialog open for
        ' correction.
        If chkDataAge.CheckedItems.Count = 0 Then
            MsgBox("出力する年次を指定して下さい。", vbExclamation)
            CloseCancelF = True
            Exit Sub
        End If
        Dim FN As String = FileSelector.Path
        If FN = "" Then
            MsgBox("保存先ファイルが指定されていません。", vbExclamation)
            CloseCancelF = True
            Exit Sub
        End If
        Dim TPath As String = clsGeneric.MakeTempFolder
        If TPath = "" Then
            MsgBox("一時ファイルが作成できませんでした。", vbExclamation)
            CloseCancelF = True
            Exit Sub
        End If
        Dim frm As Form1 = CType(Me.Owner, Form1)
        Try
            For i As Integer = 0 To chkDataAge.Items.Count - 1
                If chkDataAge.GetItemChecked(i) Then
                    ' scrData2 carries the export-only settings: no background tiles and an opaque
                    ' layer at alpha 100. ScrData itself is passed back to printMap afterwards to
                    ' restore the view.
                    Dim scrData2 As Screen_info = ScrData
                    scrData2.BackTile.Visble = False
                    scrData2.KJTile.TransparentF = False
                    scrData2.KJTile.AlphaValue = 100
                    ' Indices below the last one are age datasets whose FolderName selects the
                    ' sub-layer; the last index is the base map entry added in ShowDialog.
                    If i < chkDataAge.Items.Count - 1 Then
                        Dim ad_s As strkjmapDataSetAge_Info = CType(kjdataset.AgeDataSet(i), strkjmapDataSetAge_Info)
                        scrData2.KJTile.TileMapIDSub = ad_s.FolderName
                    Else
                        '地理院地図を追加した場合..
                        scrData2.KJTile.TileMapID = "gsimap"
                        scrData2.KJTile.TileMapIDSub = "standard"
                    End If

                    ' The item's label is passed as the title drawn on the map, and getScrenBitMap
                    ' then captures that render.
                    frm.printMap(picBox, scrData2, False, CStr(chkDataAge.Items.Item(i)))

                    Dim bm As Bitmap = frm.getScrenBitMap(False)
                    ' For FN = out.kmz the image for index 2 is out2.jpg, the same name kmlOut
                    ' writes into its href.
                    bm.Save(IO.Path.Combine(TPath, IO.Path.GetFileNameWithoutExtension(FN) & i.ToString & ".jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
                End If

            Next
            kmlOut(TPath, FN)
            ' ZipFile.CreateFromDirectory throws when the target already exists, so any existing
            ' file is removed first.
            If IO.File.Exists(FN) Then
                IO.File.Delete(FN)
            End If
            ' The zip holds doc.kml and the jpgs at its root, the layout a KMZ reader expects.
            System.IO.Compression.ZipFile.CreateFromDirectory(TPath, FN)
            IO.Directory.Delete(TPath, True)
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
            ' On any failure the temp folder is removed and the map is redrawn from ScrData before
            ' the dialog is kept open.
            If IO.Directory.Exists(TPath) Then IO.Directory.Delete(TPath, True)
            frm.printMap(picBox, ScrData, False, "")
            CloseCancelF = True
            Exit Sub
        End Try
        '地図を戻す
        frm.printMap(picBox, ScrData, False, "")
        If MsgBox(FN & "を保存しました。ファイルを開きますか？", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Try
                ' Opens the saved file with whatever application is associated with its extension.
                System.Diagnostics.Process.Start(FN)
            Catch ex As Exception
                MsgBox(ex.Message, vbExclamation)
            End Try
        End If


    End Sub


End Class
