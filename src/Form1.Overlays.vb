Partial Public Class Form1
    ''' <summary>
    ''' 現在の年代の図郭を描く
    ''' </summary>
    Private Sub MapFrame_Print(ByRef g As Graphics, ByRef ScrData As Screen_info)
        Dim p As New Pen(Color.Red, 2)
        For Each sh As strMapList_Info In getMapSheets(ScrData)
            ' The NorthWest corner gives the rectangle's first corner and the SouthEast corner the
            ' opposite one, as Rectangle.FromLTRB expects.
            Dim P1 As Point = ScrData.getSxSy(sh.LatLonBox.NorthWest.toPointF, MapData.Map)
            Dim P2 As Point = ScrData.getSxSy(sh.LatLonBox.SouthEast.toPointF, MapData.Map)
            g.DrawRectangle(p, Rectangle.FromLTRB(P1.X, P1.Y, P2.X, P2.Y))
        Next
        p.Dispose()
    End Sub

    ''' <summary>
    ''' スクリーンの今昔マップの年代の図葉（年代が地理院地図なら空）
    ''' </summary>
    Private Function getMapSheets(ByRef ScrData As Screen_info) As ArrayList
        ' Returns the sheet list of the age whose FolderName equals TileMapIDSub. When the map ID
        ' is unknown or no age matches, it returns an empty list instead, so callers can loop over
        ' the result without a null check.
        If kjmapDataSet.ContainsKey(ScrData.KJTile.TileMapID) Then
            Dim st As strkjmapDataSetList_info = kjmapDataSet(ScrData.KJTile.TileMapID)
            For Each age As strkjmapDataSetAge_Info In st.AgeDataSet
                If age.FolderName = ScrData.KJTile.TileMapIDSub Then Return age.MapList
            Next
        End If
        Return New ArrayList
    End Function

    ''' <summary>
    ''' 右下にスケールバーを描く。長さは画面幅の1/4以下で1,2,5×10^n mの切りのよい値。
    ''' </summary>
    Private Sub Scale_Print(ByRef g As Graphics, ByRef ScrData As Screen_info)
        Dim W As Integer = ScrData.MapScreen_Scale.Width, H As Integer = ScrData.MapScreen_Scale.Height
        ' Ground distance in km across the full screen width, measured along a row 20 pixels above
        ' the bottom edge.
        Dim km As Single = Distance_Ido_Kedo(ScrData.getSRXY(New Point(0, H - 20)), ScrData.getSRXY(New Point(W, H - 20)), MapData.Map)
        If km <= 0 Then Exit Sub
        ' Quarter of the screen width in metres is the longest the bar may be. Example: km 3.2
        ' gives 800 m, L starts at 100, 500 <= 800 so L becomes 500.
        Dim maxM As Double = km * 1000 / 4
        Dim L As Double = 10 ^ Math.Floor(Math.Log10(maxM))
        If L * 5 <= maxM Then
            L *= 5
        ElseIf L * 2 <= maxM Then
            L *= 2
        End If
        ' Pixel length of the bar. In the 500 m example with W 800 this is 500 / 3200 * 800 = 125
        ' pixels.
        Dim px As Integer = CInt(L / (km * 1000) * W)
        ' 500 shows as "500m" and 2000 as "2km".
        Dim txt As String = If(L >= 1000, (L / 1000).ToString & "km", L.ToString & "m")
        Dim f As New Font(My.Settings.Font, My.Settings.ScaleFontSize, FontStyle.Regular, GraphicsUnit.Point)
        Dim ts As SizeF = g.MeasureString(txt, f)
        Dim x0 As Integer = W - px - 15, y0 As Integer = H - 15
        ' A translucent white backing that reaches 5 pixels past each end of the bar and covers
        ' the label above it.
        g.FillRectangle(New SolidBrush(Color.FromArgb(200, 255, 255, 255)), x0 - 5, CInt(y0 - ts.Height - 10), px + 10, CInt(ts.Height + 20))
        Dim p As New Pen(Color.Black, 2)
        g.DrawLines(p, New Point() {New Point(x0, y0 - 6), New Point(x0, y0), New Point(x0 + px, y0), New Point(x0 + px, y0 - 6)})
        g.DrawString(txt, f, Brushes.Black, x0 + (px - ts.Width) / 2, y0 - ts.Height - 4)
        p.Dispose()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' 表示中の各スクリーンで、マウス位置にある図葉の名前と注記を地図情報ボックスに出す
    ''' </summary>
    Private Sub MapInformationPrint(ByVal latlon As strLatLon)
        Dim f As New Font(My.Settings.Font, My.Settings.MapInformationFontSize, FontStyle.Regular, GraphicsUnit.Point)
        ' Each of the four screens is handled on its own, and hidden screens are skipped.
        For n As Integer = 0 To 3
            If picMap(n).Visible = False Then Continue For
            Dim txt As String = ""
            For Each sh As strMapList_Info In getMapSheets(ScrData(n))
                With sh.LatLonBox
                    ' Edges count as inside, so a point on a shared border lists both sheets, one
                    ' per line.
                    If .SouthEast.Latitude <= latlon.Latitude AndAlso latlon.Latitude <= .NorthWest.Latitude AndAlso
                        .NorthWest.Longitude <= latlon.Longitude AndAlso latlon.Longitude <= .SouthEast.Longitude Then
                        txt &= If(txt = "", "", vbCrLf) & sh.name & " " & sh.note
                    End If
                End With
            Next
            If txt = "" Then
                picMapInformationa(n).Visible = False
                Continue For
            End If
            Dim ts As Size = TextRenderer.MeasureText(txt, f)
            Dim bmp As New Bitmap(ts.Width + 10, ts.Height + 10)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.FromArgb(255, 255, 255, 230))
            g.DrawString(txt, f, Brushes.Black, 5, 5)
            g.Dispose()
            ' The previous bitmap is disposed before it is replaced, so repeated mouse moves do
            ' not pile up images.
            If picMapInformationa(n).Image IsNot Nothing Then picMapInformationa(n).Image.Dispose()
            With picMapInformationa(n)
                .Image = bmp
                .Size = bmp.Size
                ' Places the box at the top-right of its map with a 5-pixel margin.
                .Location = New Point(picMap(n).Width - bmp.Width - 5, 5)
                .Visible = True
            End With
        Next
        f.Dispose()
    End Sub
End Class
