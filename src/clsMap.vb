''' <summary>
''' Provides map-view helpers for a WinForms PictureBox, shared default drawing styles and a GPX
''' track reader. The picture-box class zooms the shown bitmap around the cursor on a wheel turn and
''' updates the caller's screen range through ScreenView. For dragging it keeps a snapshot in
''' backCanvas, so getPictureImage must run first; DragPicture, setBackCanvasSamePosition and the
''' pair GetBackCanvasGrapics then setGraphics all redraw from that snapshot, and
''' DisposeBackCanvasPictureImage releases it. clsBase builds line, tile and arrow styles, with most
''' variants starting from Line() and changing a few fields. clsGPX parses a GPX file into one point
''' array per track segment and turns each array into a single-line shape.
''' </summary>
Public Class clsPictureBoxDragOrWheelImageChange
    ''' <summary>
    ''' Only setGraphics reads this field; every other method works on the PictureBox passed to it
    ''' as a parameter.
    ''' </summary>
    Dim picMap As PictureBox
    Sub New(ByRef pictureBox As PictureBox)
        picMap = pictureBox
    End Sub

#Region "ピクチャボックスのホイール動作でイメージを拡大・縮小する"
    'マウスホイールにおけるピクチャボックスのイメージサイズを変更して表示する
    Public Sub pictureBoxMouseWheel(ByRef picMap As PictureBox, CenterLocation As Point, wheelDelta As Integer, ByRef ScrData As Screen_info)
        '地図の拡大率を求める
        Dim ZoomRation = My.Settings.ZoomRation
        ' Zooming out shrinks by the ratio and zooming in grows by twice the ratio; with a ratio
        ' of 0.1 the factor is 0.9 for a negative delta and 1.2 otherwise.
        Dim ZoomScroll As Single = If(wheelDelta < 0, 1 - ZoomRation, 1 + ZoomRation * 2)

        With picMap
            Dim canvas As Bitmap
            Dim g As Graphics
            Dim GenZikeiRect As Rectangle
            ' Any failure, such as DrawImage with no image set, is swallowed, and the control
            ' keeps its current image.
            Try
                '一時保管用キャンバスを生成、イメージのグラフィックを設定
                canvas = New Bitmap(.Width, .Height)
                g = Graphics.FromImage(canvas)
                '変形後のイメージの座標とサイズを求める
                Dim Canvaslocation As Point = New Point(
                        CenterLocation.X - (CenterLocation.X * ZoomScroll),
                        CenterLocation.Y - (CenterLocation.Y * ZoomScroll))
                Dim CanvasSize As Size = New Size(
                        .Width * ZoomScroll,
                        .Height * ZoomScroll)
                ' Scaling about the cursor keeps the pixel under it fixed: with the cursor at
                ' (100,50) and a factor of 1.2 the image starts at (-20,-10), and its point
                ' (100,50) lands at -20+100*1.2 = 100 and -10+50*1.2 = 50.
                GenZikeiRect = New Rectangle(Canvaslocation, CanvasSize)
                'イメージの変形を実行
                g.DrawImage(.Image, GenZikeiRect)
                '現在の背景イメージを除外し、新しい背景イメージに変更
                If Not .Image Is Nothing Then
                    ' The old image is disposed only after it has been drawn into the new canvas,
                    ' which now replaces it.
                    .Image.Dispose()
                End If
                .Image = canvas
                .Refresh()
                'リソースを解放する
                g.Dispose()
            Catch ex As Exception
            End Try
        End With
        ' This runs after the Try block, so the view range is rescaled with the same factor
        ' whether or not the redraw succeeded.
        ScrData.ScrView = ScreenView(ScrData, CenterLocation, ZoomScroll)
    End Sub

    ''' <summary>
    ''' The snapshot that the drag and line-drawing methods redraw from; getPictureImage has to fill
    ''' it before those methods run.
    ''' </summary>
    Dim backCanvas As Bitmap                                'ラインのドラッグ中のバックグラウンド用キャンバス
    '現在のイメージ情報をバックグラウンドに取得
    Public Sub getPictureImage(ByRef picMap As PictureBox)
        ' The snapshot takes the control's size, and the current image is copied onto it at 0,0,
        ' so a blank control leaves a transparent bitmap.
        backCanvas = New Bitmap(picMap.Width, picMap.Height)
        Dim backCanvasgraphics As Graphics = Graphics.FromImage(backCanvas)

        If Not picMap.Image Is Nothing Then
            Try
                backCanvasgraphics.DrawImage(picMap.Image, 0, 0)
            Catch ex As Exception
            End Try
        End If

        backCanvasgraphics.Dispose()

    End Sub

    '取得しているイメージ情報を背景イメージに設定
    Public Sub setBackCanvasSamePosition(ByRef picMap As PictureBox)
        Dim canvas As New Bitmap(picMap.Width, picMap.Height)
        Dim g As Graphics = Graphics.FromImage(canvas)
        Dim location As New Point(0, 0)
        ' The snapshot is put back without an offset, which returns the view to where it was
        ' before a drag.
        g.DrawImage(backCanvas, location)
        picMap.Image = canvas
        picMap.Refresh()
        'リソースを解放する
        g.Dispose()
    End Sub

    Dim canvasSub As Bitmap
    '取得しているイメージ情報にGraphics情報を生成
    Public Function GetBackCanvasGrapics(ByRef picMap As PictureBox) As Graphics
        ' A new bitmap the size of the control is created on each call; setGraphics later places
        ' it in the control.
        canvasSub = New Bitmap(picMap.Width, picMap.Height)
        ' The caller draws on this Graphics and then passes it to setGraphics. That method shows
        ' canvasSub and disposes the Graphics; the bitmap is disposed when the next image replaces it.
        GetBackCanvasGrapics = Graphics.FromImage(canvasSub)
        ' The snapshot is drawn first, so anything the caller draws appears over the captured
        ' image rather than over a blank canvas.
        GetBackCanvasGrapics.DrawImage(backCanvas, 0, 0)
    End Function
    ''' <summary>
    ''' The Graphics passed in is only disposed here; the bitmap shown is always canvasSub from the
    ''' last GetBackCanvasGrapics call, on the control given to the constructor.
    ''' </summary>
    Public Sub setGraphics(ByRef g As Graphics)

        If Not picMap.Image Is Nothing Then
            picMap.Image.Dispose()
        End If
        picMap.Image = canvasSub
        picMap.Refresh()
        'リソースを解放する
        g.Dispose()

    End Sub

    'バックイメージの削除
    Public Sub DisposeBackCanvasPictureImage()
        ' After this call, getPictureImage must run again before any method that draws backCanvas
        ' is used.
        backCanvas.Dispose()
    End Sub
    'バックイメージの移動サイズを返す
    Dim moveSize As Size
    ''' <summary>
    ''' Gives the offset from the last DragPicture call, so the caller can shift its own coordinates
    ''' once the drag ends.
    ''' </summary>
    Public Function Get_LastMoveSize() As Size
        Return moveSize
    End Function

    'ドラッグ中は取得しているイメージを移動量だけずらして表示する
    Public Sub DragPicture(ByRef picMap As PictureBox, ByVal Location As Point, ByVal DownPosition As Point)
        ' The offset is the cursor's travel since the button press; pressing at (10,10) and moving
        ' to (40,25) gives (30,15).
        moveSize = New Size(Location.X - DownPosition.X, Location.Y - DownPosition.Y)
        Dim canvas As New Bitmap(picMap.Width, picMap.Height)
        Dim g As Graphics = Graphics.FromImage(canvas)
        ' The white fill covers the strip that the shifted snapshot no longer reaches.
        g.Clear(Color.White)
        g.DrawImage(backCanvas, moveSize.Width, moveSize.Height)
        g.Dispose()
        If Not picMap.Image Is Nothing Then
            picMap.Image.Dispose()
        End If
        picMap.Image = canvas
        picMap.Refresh()
    End Sub

    '拡大率ZoomScrollでCenterLocationの地点を動かさない表示範囲を返す
    Public Function ScreenView(ByRef ScrData As Screen_info, ByVal CenterLocation As Point, ByVal ZoomScroll As Single) As RectangleF
        ' P is the cursor point as converted by getSRXY, and the rectangle below keeps P at the
        ' same relative place in the view.
        Dim P As PointF = ScrData.getSRXY(CenterLocation)
        With ScrData.ScrView
            ' Each edge moves toward P by the zoom factor: with X=0, Width=100, P.X=50 and a
            ' factor of 2 this gives X=25 and Width=50, so P stays at the middle.
            Return New RectangleF(P.X - (P.X - .X) / ZoomScroll, P.Y - (P.Y - .Y) / ZoomScroll, .Width / ZoomScroll, .Height / ZoomScroll)
        End With
    End Function
#End Region

End Class
Public Class clsBase
    ''' <summary>
    ''' Shared default for how latitude and longitude are printed; other code can change it at run
    ''' time.
    ''' </summary>
    Public Shared Ido_Kedo_Print_Pattern As enmLatLonPrintPattern = enmLatLonPrintPattern.DegreeMinuteSecond

    '標準設定必要事項をここで設定（表示・線設定はサポートツール１で）
    Public Shared SetFont As String = "ＭＳ　ゴシック"

    '線集
    Public Shared Function Line() As Line_Property
        ' The base style has round ends and joins, and a miter limit of 10 that only matters for
        ' miter joins.
        Line.Edge_Connect_Pattern.Edge_Pattern = enmEdge_Pattern.Round
        Line.Edge_Connect_Pattern.Join_Pattern = enmJoinPattern.Round
        Line.Edge_Connect_Pattern.MiterLimitValue = 10

        '線の設定
        Line.CrossLine.XLine_f = False
        Line.ParallelLine.P_Line_f = False
        Line.BasicLine.pattern = enmLinePattern.Solid
        Line.BasicLine.SolidLine.Color.setColor(Color.Black)
        Line.BasicLine.SolidLine.Width = 0
        Dim setline As New OptionalLine_Data_info
        ' All six centre-line parts get the same defaults and start unused; the lines after the
        ' loop switch on only the ones this style needs.
        For i = 0 To 5
            setline.Color.setColor(Color.Black)
            setline.Length = 0.5
            setline.Use_F = False
            setline.Print_f = True
            setline.Width = 0
            Line.BasicLine.Set_CenterLineParts(i, setline)
        Next
        ' Parts 0 and 1 form a solid dash and a gap: part 1 is in use but not printed, and the
        ' pattern stays Solid until a variant sets BROKEN.
        Line.BasicLine.CenterLineParts0.Use_F = True
        Line.BasicLine.CenterLineParts1.Use_F = True
        Line.BasicLine.CenterLineParts1.Print_f = False

        'クロス線の設定
        Dim setx As New Optional_X_Line_Data_info
        ' All six cross-line parts are reset to an unused plain line mark; PictureNumber -1 means
        ' that no picture is chosen.
        For i = 0 To 5
            setx.Color.setColor(Color.Black)
            setx.Use_F = False
            setx.pattern = enmLineCrossPattern.Line
            setx.Length = 1
            setx.Width = 0
            setx.Interval = 1
            setx.TileMark.PrintMark = enmMarkPrintType.Mark
            setx.TileMark.ShapeNumber = 0
            setx.TileMark.PictureNumber = -1
            setx.TileMark.Kakudo = 0
            setx.TileMark.WordFontName = SetFont
            setx.TileMark.wordmark = ""
            setx.TileMark.Mark_Line_Color.setColor(Color.Black)
            Line.CrossLine.Set_CrossLineParts(i, setx)
        Next
        Line.CrossLine.XLineParts0.Use_F = True

        '平行線の設定
        Line.ParallelLine.P_CenterLine = Line.BasicLine
        Line.ParallelLine.InnerColor_f = True
        Line.ParallelLine.InnerColor.setColor(Color.White)
        Line.ParallelLine.Interval = 0.4#
        Line.ParallelLine.Center_Line_f = False
        Line.ParallelLine.CenterLine_ParaLine_f = True
    End Function
    Public Shared Function DoubleLine() As Line_Property
        ' DoubleLine adds the parallel sides to the base line, and TripleLine builds on it by also
        ' drawing the centre line.
        DoubleLine = Line()
        DoubleLine.ParallelLine.P_Line_f = True
    End Function
    Public Shared Function TripleLine() As Line_Property
        TripleLine = DoubleLine()
        TripleLine.ParallelLine.Center_Line_f = True
    End Function
    Public Shared Function BlancLine() As Line_Property
        BlancLine = Line()
        BlancLine.BasicLine.pattern = enmLinePattern.InVisible
    End Function
    Public Shared Function BrokenLine() As Line_Property
        BrokenLine = Line()
        ' A dash of 2 followed by a gap of 0.8; part 1 is the gap because it is in use but not
        ' printed.
        BrokenLine.BasicLine.pattern = enmLinePattern.BROKEN
        BrokenLine.BasicLine.CenterLineParts0.Length = 2
        BrokenLine.BasicLine.CenterLineParts0.Use_F = True
        BrokenLine.BasicLine.CenterLineParts1.Length = 0.8
        BrokenLine.BasicLine.CenterLineParts1.Use_F = True
        BrokenLine.BasicLine.CenterLineParts1.Print_f = False
    End Function
    Public Shared Function DotLine() As Line_Property
        ' Equal dash and gap of 0.3 with flat ends, which keeps each short dash from growing past
        ' its length.
        DotLine = Line()
        DotLine.BasicLine.pattern = enmLinePattern.BROKEN
        DotLine.BasicLine.CenterLineParts0.Length = 0.3
        DotLine.BasicLine.CenterLineParts0.Use_F = True
        DotLine.BasicLine.CenterLineParts1.Length = 0.3
        DotLine.BasicLine.CenterLineParts1.Use_F = True
        DotLine.BasicLine.CenterLineParts1.Print_f = False
        DotLine.Edge_Connect_Pattern.Edge_Pattern = enmEdge_Pattern.Flat
    End Function
    Public Shared Function Chain1Line() As Line_Property
        Chain1Line = Line()
        ' This gives a repeating dash 1.5, gap 0.5, dash 0.5, gap 0.5; Chain2Line below adds one
        ' more short dash and gap.
        Chain1Line.BasicLine.pattern = enmLinePattern.BROKEN
        Chain1Line.BasicLine.CenterLineParts0.Length = 1.5
        Chain1Line.BasicLine.CenterLineParts0.Use_F = True
        Chain1Line.BasicLine.CenterLineParts1.Length = 0.5
        Chain1Line.BasicLine.CenterLineParts1.Use_F = True
        Chain1Line.BasicLine.CenterLineParts1.Print_f = False
        Chain1Line.BasicLine.CenterLineParts2.Length = 0.5
        Chain1Line.BasicLine.CenterLineParts2.Use_F = True
        Chain1Line.BasicLine.CenterLineParts3.Length = 0.5
        Chain1Line.BasicLine.CenterLineParts3.Use_F = True
        Chain1Line.BasicLine.CenterLineParts3.Print_f = False
    End Function
    Public Shared Function Chain2Line() As Line_Property
        Chain2Line = Line()
        Chain2Line.BasicLine.pattern = enmLinePattern.BROKEN
        Chain2Line.BasicLine.CenterLineParts0.Length = 1.5
        Chain2Line.BasicLine.CenterLineParts0.Use_F = True
        Chain2Line.BasicLine.CenterLineParts1.Length = 0.5
        Chain2Line.BasicLine.CenterLineParts1.Use_F = True
        Chain2Line.BasicLine.CenterLineParts1.Print_f = False
        Chain2Line.BasicLine.CenterLineParts2.Length = 0.5
        Chain2Line.BasicLine.CenterLineParts2.Use_F = True
        Chain2Line.BasicLine.CenterLineParts3.Length = 0.5
        Chain2Line.BasicLine.CenterLineParts3.Use_F = True
        Chain2Line.BasicLine.CenterLineParts3.Print_f = False
        Chain2Line.BasicLine.CenterLineParts4.Length = 0.5
        Chain2Line.BasicLine.CenterLineParts4.Use_F = True
        Chain2Line.BasicLine.CenterLineParts5.Length = 0.5
        Chain2Line.BasicLine.CenterLineParts5.Use_F = True
        Chain2Line.BasicLine.CenterLineParts5.Print_f = False
    End Function
    Public Shared Function BoldLine() As Line_Property
        BoldLine = Line()
        ' Only the solid width changes here: 0.3 for the bold style and 0.5 for BoldExLine.
        BoldLine.BasicLine.SolidLine.Width = 0.3
    End Function
    Public Shared Function BoldExLine() As Line_Property
        BoldExLine = Line()
        BoldExLine.BasicLine.SolidLine.Width = 0.5
    End Function
    Public Shared Function DoubleWideLine() As Line_Property
        DoubleWideLine = DoubleLine()
        ' Widening the gap between the parallel sides gives the wide variants: 0.5 here, 0.9 and 1
        ' in the two after it.
        DoubleWideLine.ParallelLine.Interval = 0.5
        DoubleWideLine.BasicLine.SolidLine.Width = 0.1
    End Function
    Public Shared Function DoubleWideExLine() As Line_Property
        DoubleWideExLine = DoubleWideLine()
        DoubleWideExLine.ParallelLine.Interval = 0.9
        DoubleWideExLine.BasicLine.SolidLine.Width = 0.1
    End Function
    Public Shared Function TripleWideLine() As Line_Property
        TripleWideLine = TripleLine()
        TripleWideLine.ParallelLine.Interval = 1
        TripleWideLine.BasicLine.SolidLine.Width = 0.1
    End Function
    Public Shared Function RailLine() As Line_Property
        RailLine = Line()
        ' Cross marks every 1 unit with a length of 0.5 over a thin solid line give a rail
        ' pattern; SideLine hides the base line and packs the marks tighter.
        RailLine.CrossLine.XLine_f = True
        RailLine.CrossLine.XLineParts0.Interval = 1
        RailLine.CrossLine.XLineParts0.Use_F = True
        RailLine.CrossLine.XLineParts0.Width = 0
        RailLine.CrossLine.XLineParts0.Length = 0.5
        RailLine.CrossLine.XLineParts0.pattern = enmLineCrossPattern.Line
        RailLine.BasicLine.SolidLine.Width = 0.1
        RailLine.Edge_Connect_Pattern.Edge_Pattern = enmEdge_Pattern.Flat
    End Function
    Public Shared Function UndergroundRailLine() As Line_Property
        UndergroundRailLine = Line()
        ' Thick 0.7 dashes with unprinted gaps of 1 over a broken base line.
        UndergroundRailLine.BasicLine.pattern = enmLinePattern.BROKEN
        UndergroundRailLine.BasicLine.CenterLineParts0.Use_F = True
        UndergroundRailLine.BasicLine.CenterLineParts0.Print_f = True
        UndergroundRailLine.BasicLine.CenterLineParts0.Length = 0.7
        UndergroundRailLine.BasicLine.CenterLineParts0.Width = 0.3
        UndergroundRailLine.BasicLine.CenterLineParts1.Use_F = True
        UndergroundRailLine.BasicLine.CenterLineParts1.Print_f = False
        UndergroundRailLine.BasicLine.CenterLineParts1.Length = 1
        UndergroundRailLine.BasicLine.CenterLineParts1.Width = 0.3
        UndergroundRailLine.Edge_Connect_Pattern.Edge_Pattern = enmEdge_Pattern.Flat
    End Function
    Public Shared Function CircleLine() As Line_Property
        CircleLine = Line()
        ' Circle marks every 1 unit; RectLine switches them to rectangles, and the Dot variants
        ' hide the base line so that only the marks remain.
        CircleLine.CrossLine.XLine_f = True
        CircleLine.CrossLine.XLineParts0.Interval = 1
        CircleLine.CrossLine.XLineParts0.Use_F = True
        CircleLine.CrossLine.XLineParts0.Width = 0
        CircleLine.CrossLine.XLineParts0.Length = 0.6
        CircleLine.CrossLine.XLineParts0.pattern = enmLineCrossPattern.Circle
    End Function
    Public Shared Function RectLine() As Line_Property
        RectLine = CircleLine()
        RectLine.BasicLine.SolidLine.Width = 0.1
        RectLine.CrossLine.XLineParts0.pattern = enmLineCrossPattern.Rectangle
    End Function
    Public Shared Function CircleDotLine() As Line_Property
        CircleDotLine = CircleLine()
        CircleDotLine.BasicLine.pattern = enmLinePattern.InVisible
    End Function
    Public Shared Function RectDotLine() As Line_Property
        RectDotLine = RectLine()
        RectDotLine.BasicLine.pattern = enmLinePattern.InVisible
    End Function
    Public Shared Function SideLine() As Line_Property
        SideLine = RailLine()
        SideLine.BasicLine.pattern = enmLinePattern.InVisible
        SideLine.CrossLine.XLineParts0.Interval = 0.5
        SideLine.CrossLine.XLineParts0.Length = 1
    End Function
    '塗りパターン
    Public Shared Function Tile() As Tile_Property
        ' The default tile paints with a white background and uses the base line for its hatch
        ' lines.
        Tile.TileCode = enmTilePattern.Paint
        Tile.Line = Line()
        Tile.Density = 1
        Tile.BGCOLOR.setColor(Color.White)
    End Function
    Public Shared Function BlancTile()
        ' Writing clsBase.Tile in full calls the shared function, because the bare name Tile
        ' refers to the local variable here.
        Dim Tile As Tile_Property = kjmap3.clsBase.Tile
        With Tile
            .TileCode = enmTilePattern.Blank
        End With
        Return Tile
    End Function

    '矢印
    Public Shared Function Arrow() As Arrow_Data
        ' Both arrowheads are off by default, with an angle of 50 and a width increase of 2.
        Arrow.End_Arrow_F = False
        Arrow.Start_Arrow_F = False
        Arrow.Type = 0
        Arrow.WidthPlus = 2
        Arrow.Kakudo = 50
        Arrow.LWidthRatio = 1
    End Function

End Class
Public Class clsGPX
    ''' <summary>
    ''' Holds one PointF array per finished track segment; each call to Get_GPXFile replaces it.
    ''' </summary>
    Private ObjData As ArrayList
    ''' <summary>
    ''' GPXファイルを読み込み、トラックセグメント毎に1本のラインにする
    ''' </summary>
    Public Function Get_GPXFile(ByVal FileName As String, ByRef Data() As kjmap_DrawData_Info) As Boolean
        ' The list is reset before reading, so segments from an earlier file never carry over.
        ObjData = New ArrayList
        Get_GPXFile = readGPX(FileName)
        ' Segments finished before a read error are still converted; a file with no segments
        ' leaves Data as an empty array.
        ReDim Data(ObjData.Count - 1)
        For i As Integer = 0 To ObjData.Count - 1
            ' Each point holds longitude in X and latitude in Y, as readGPX fills them.
            Dim P() As PointF = CType(ObjData(i), PointF())
            With Data(i)
                .shape = enmShape.LineShape
                .numofLine = 1
                ReDim .linePoint(0)
                ReDim .linePoint(0).Point(P.Length - 1)
                For j As Integer = 0 To P.Length - 1
                    .linePoint(0).Point(j) = New strLatLon(P(j))
                Next
            End With
        Next
    End Function
    Private Function readGPX(ByVal FileName As String) As Boolean
        Dim xmlRSt As New System.Xml.XmlReaderSettings()
        ' Starts with room for 101 points and grows as needed; the array is trimmed to its exact
        ' length when a segment ends.
        Dim Data(100) As PointF
        xmlRSt.IgnoreWhitespace = True
        xmlRSt.IgnoreComments = True
        Try
            Dim xRd As System.Xml.XmlReader = System.Xml.XmlReader.Create(FileName, xmlRSt)
            Dim DataNo As Integer = 0
            Try
                Do While xRd.Read()
                    Select Case xRd.NodeType
                        Case System.Xml.XmlNodeType.Element
                            Select Case xRd.Name
                                Case "trkseg"
                                    DataNo = 0
                                    ' A new array is needed for each segment, because the previous
                                    ' one is already stored in ObjData and would otherwise be
                                    ' overwritten.
                                    ReDim Data(100)
                                Case "trkpt"
                                    xRd.MoveToAttribute("lat")
                                    ' The array doubles when it is full: at the 102nd point,
                                    ' DataNo 101 exceeds bound 100, so the bound grows to 202.
                                    If (Data.GetUpperBound(0) < DataNo) Then
                                        ReDim Preserve Data(DataNo * 2)
                                    End If
                                    ' Val parses with a period as the decimal sign whatever the
                                    ' culture, and MoveToElement returns the reader to the element
                                    ' before the next attribute is read.
                                    Data(DataNo).Y = Conversion.Val(xRd.Value)
                                    xRd.MoveToElement()
                                    xRd.MoveToAttribute("lon")
                                    Data(DataNo).X = Conversion.Val(xRd.Value)
                                    xRd.MoveToElement()
                                    DataNo += 1
                            End Select
                        Case System.Xml.XmlNodeType.Text
                        Case System.Xml.XmlNodeType.EndElement
                            Select Case xRd.Name
                                Case "trkseg"
                                    ' Cuts the array to the points actually read, so DataNo 0
                                    ' gives an empty array that is still added as a segment.
                                    ReDim Preserve Data(DataNo - 1)
                                    ObjData.Add(Data)
                            End Select
                    End Select
                Loop
            Catch ex As System.Xml.XmlException
                ' Malformed XML shows the full exception text and returns False; the Finally block
                ' closes the reader in every case.
                MsgBox(ex.ToString)
                Return False
            Finally
                xRd.Close()
            End Try
        Catch ex As System.Exception
            ' Errors outside XML parsing, such as a file that cannot be opened, show only the
            ' message and return False.
            MsgBox(ex.Message)
            Return False
        End Try
        Return True
    End Function
End Class
