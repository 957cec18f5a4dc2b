''' <summary>
''' スクリーン（地図表示用PictureBox）の表示範囲と地図座標・画面座標の変換
''' </summary>
Public Structure Screen_info
    ''' <summary>
    ''' 表示したい地図座標の範囲。画面の縦横比に合わせ、中心を保って広げて表示する。
    ''' </summary>
    Public ScrView As RectangleF
    Public KJTile As TileSettingInfo
    Public BackTile As TileSettingInfo
    ''' <summary>
    ''' スクリーンの画面座標の範囲
    ''' </summary>
    Public MapScreen_Scale As Rectangle
    ''' <summary>
    ''' Margin, MapArea and AspectFixF are set by init and read by Set_PictureBox_and_CulculateMul.
    ''' MapArea is also the fallback view when ScrView has no area.
    ''' </summary>
    Private Margin As ScreenMargin
    ''' <summary>
    ''' getSxSy and getSRXY use the scale and offsets written here by
    ''' Set_PictureBox_and_CulculateMul, so init must run before any conversion.
    ''' </summary>
    Private Mag As Magnification
    Private MapArea As RectangleF
    Private AspectFixF As Boolean

    ''' <summary>
    ''' ScrView starts as the whole map area, and the scale is computed at once, so the conversions
    ''' are ready when init returns.
    ''' </summary>
    Public Sub init(ByRef picMap As PictureBox, ByVal _Margin As ScreenMargin, ByVal _MapArea As RectangleF, ByVal _AspectFixF As Boolean)
        Margin = _Margin
        MapArea = _MapArea
        AspectFixF = _AspectFixF
        ScrView = _MapArea
        Set_PictureBox_and_CulculateMul(picMap)
    End Sub

    ''' <summary>
    ''' PictureBoxの大きさからScrViewが余白の内側に収まる倍率と移動量を求める
    ''' </summary>
    Public Sub Set_PictureBox_and_CulculateMul(ByRef picMap As PictureBox)
        MapScreen_Scale = New Rectangle(0, 0, picMap.Width, picMap.Height)
        Dim w As Double = Math.Max(1, picMap.Width - Margin.Left - Margin.Right)
        Dim h As Double = Math.Max(1, picMap.Height - Margin.Top - Margin.Bottom)
        ' A view with no width or height would make the divisions below infinite, so the full map
        ' area is used instead.
        If ScrView.Width <= 0 Or ScrView.Height <= 0 Then ScrView = MapArea
        Dim MulX As Double = w / ScrView.Width, MulY As Double = h / ScrView.Height
        ' With AspectFixF the smaller factor wins, so all of ScrView fits. For example, an 800x600
        ' inner area and a 100x50 view give MulX 8 and MulY 12, so Mul is 8 and extra height is
        ' shown. Without AspectFixF only MulX is used, and the view can be cut off vertically.
        If AspectFixF Then
            Mag.Mul = Math.Min(MulX, MulY)
        Else
            Mag.Mul = MulX
        End If
        ' ScrViewの中心を余白内側の中心に合わせる
        Mag.Xplus = Margin.Left + w / 2 - (ScrView.X + ScrView.Width / 2) * Mag.Mul
        Mag.YPlus = Margin.Top + h / 2 - (ScrView.Y + ScrView.Height / 2) * Mag.Mul
    End Sub

    ''' <summary>
    ''' 地図座標→画面座標
    ''' </summary>
    Public Function getSxSy(ByVal P As PointF) As Point
        ' CInt rounds to the nearest integer, with halves going to the even value. A round trip
        ' through getSRXY can therefore drift by up to half a pixel's worth of map units.
        Return New Point(CInt(P.X * Mag.Mul + Mag.Xplus), CInt(P.Y * Mag.Mul + Mag.YPlus))
    End Function

    ''' <summary>
    ''' 経緯度(X=経度,Y=緯度)→画面座標
    ''' </summary>
    Public Function getSxSy(ByVal LatLon As PointF, ByRef Map As Map_Info) As Point
        Return getSxSy(spatial.Get_Converted_XY(LatLon, Map))
    End Function

    ''' <summary>
    ''' 画面座標→地図座標
    ''' </summary>
    Public Function getSRXY(ByVal P As Point) As PointF
        ' This is the exact inverse of getSxSy's linear mapping. Mul is nonzero once the inner
        ' size and the ScrView size are positive.
        Return New PointF(CSng((P.X - Mag.Xplus) / Mag.Mul), CSng((P.Y - Mag.YPlus) / Mag.Mul))
    End Function

    ''' <summary>
    ''' Returns the center of the requested view. That center is placed at the middle of the area
    ''' inside the margins, which is the middle of the PictureBox only when the margins are
    ''' symmetric.
    ''' </summary>
    Public Function Get_CenterPoint() As PointF
        Return New PointF(ScrView.X + ScrView.Width / 2, ScrView.Y + ScrView.Height / 2)
    End Function

    ''' <summary>
    ''' 画面全体に表示されている地図座標の範囲
    ''' </summary>
    Public ReadOnly Property ScrRectangle As RectangleF
        Get
            ' Covers the whole PictureBox including the margins, so the result is usually larger
            ' than ScrView. Right and Bottom lie one pixel past the last column and row.
            Dim P1 As PointF = getSRXY(New Point(MapScreen_Scale.Left, MapScreen_Scale.Top))
            Dim P2 As PointF = getSRXY(New Point(MapScreen_Scale.Right, MapScreen_Scale.Bottom))
            Return RectangleF.FromLTRB(P1.X, P1.Y, P2.X, P2.Y)
        End Get
    End Property
End Structure
