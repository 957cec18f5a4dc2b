''' <summary>
''' 座標変換と距離の計算（地図座標はウェブメルカトル、単位は度）
''' </summary>
Public Module spatial
    ''' <summary>
    ''' Mean radius in km; with it, one degree of latitude comes to about 111.2 km.
    ''' </summary>
    Private Const EarthRadius As Double = 6370 '地球の半径（平均,km）

    ''' <summary>
    ''' 経緯度(X=経度,Y=緯度)を地図座標に変換
    ''' </summary>
    Public Function Get_Converted_XY(ByVal LatLon As PointF, ByRef Map As Map_Info) As PointF
        Dim lat As Double = LatLon.Y * Math.PI / 180
        ' Negated so that north has the smaller Y, as on screen: latitude 0 gives 0, and latitude
        ' 45 gives -50.50.
        Dim Y As Double = -Math.Log(Math.Tan(Math.PI / 4 + lat / 2)) * 180 / Math.PI
        Return New PointF(LatLon.X, CSng(Y))
    End Function

    ''' <summary>
    ''' 地図座標を経緯度(X=経度,Y=緯度)に戻す
    ''' </summary>
    Public Function Get_Reverse_XY(ByVal XY As PointF, ByRef Map As Map_Info) As PointF
        ' Inverse of the conversion above: Y -50.50 gives atan(exp(0.8814)) = 67.5 degrees, and 2
        ' x 67.5 - 90 = 45.
        Dim lat As Double = 2 * Math.Atan(Math.Exp(-XY.Y * Math.PI / 180)) - Math.PI / 2
        Return New PointF(XY.X, CSng(lat * 180 / Math.PI))
    End Function

    Public Function Get_Circumscribed_Rectangle(ByVal P1 As PointF, ByVal P2 As PointF) As RectangleF
        ' Top is the smaller Y, which in map coordinates is the north edge.
        Return RectangleF.FromLTRB(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y), Math.Max(P1.X, P2.X), Math.Max(P1.Y, P2.Y))
    End Function

    Public Function Get_Circumscribed_Rectangle(ByVal P As PointF, ByVal Rect As RectangleF) As RectangleF
        Return RectangleF.FromLTRB(Math.Min(P.X, Rect.Left), Math.Min(P.Y, Rect.Top), Math.Max(P.X, Rect.Right), Math.Max(P.Y, Rect.Bottom))
    End Function

    ''' <summary>
    ''' 点が四角形（Margin分広げる）の中にあるか
    ''' </summary>
    Public Function Check_PointInBox(ByVal X As Single, ByVal Y As Single, ByVal Margin As Single, ByVal Box As Rectangle) As Boolean
        ' The bounds are inclusive, so a point exactly on Right (Left + Width) counts as inside; a
        ' negative Margin shrinks the box.
        Return Box.Left - Margin <= X AndAlso X <= Box.Right + Margin AndAlso Box.Top - Margin <= Y AndAlso Y <= Box.Bottom + Margin
    End Function

    Public Function Distance(ByVal P1 As PointF, ByVal P2 As PointF) As Single
        Return CSng(Math.Sqrt((P1.X - P2.X) ^ 2 + (P1.Y - P2.Y) ^ 2))
    End Function

    Public Function get_Distance(ByVal P1 As Point, ByVal P2 As Point) As Integer
        ' CInt rounds half to even; (0,0) to (3,4) gives 5.
        Return CInt(Distance(P1, P2))
    End Function

    ''' <summary>
    ''' ２点間の大円距離(km)
    ''' </summary>
    Public Function Distance_Ido_Kedo(ByVal P1 As strLatLon, ByVal P2 As strLatLon) As Single
        Dim lat1 As Double = P1.Latitude * Math.PI / 180, lat2 As Double = P2.Latitude * Math.PI / 180
        Dim dlat As Double = lat2 - lat1, dlon As Double = (P2.Longitude - P1.Longitude) * Math.PI / 180
        Dim a As Double = Math.Sin(dlat / 2) ^ 2 + Math.Cos(lat1) * Math.Cos(lat2) * Math.Sin(dlon / 2) ^ 2
        ' Haversine formula: 0,0 to 0,1 gives about 111.2 km. Min(1, ...) keeps a rounding result
        ' above 1 from making Asin return NaN.
        Return CSng(2 * EarthRadius * Math.Asin(Math.Min(1, Math.Sqrt(a))))
    End Function

    ''' <summary>
    ''' 地図座標の２点間の距離(km)
    ''' </summary>
    Public Function Distance_Ido_Kedo(ByVal P1 As PointF, ByVal P2 As PointF, ByRef Map As Map_Info) As Single
        ' Both points go back to latitude and longitude first, so the result is great-circle km,
        ' not the straight map distance.
        Return Distance_Ido_Kedo(New strLatLon(Get_Reverse_XY(P1, Map)), New strLatLon(Get_Reverse_XY(P2, Map)))
    End Function

    ''' <summary>
    ''' 画面座標（Y下向き）で点を時計回りにAngle度回転
    ''' </summary>
    Public Function Trans2D(ByVal P As Point, ByVal Angle As Single) As Point
        Dim r As Double = Angle * Math.PI / 180
        ' Y points down, so Angle 90 takes (1,0) to (0,1), a clockwise quarter turn on screen.
        Return New Point(CInt(P.X * Math.Cos(r) - P.Y * Math.Sin(r)), CInt(P.X * Math.Sin(r) + P.Y * Math.Cos(r)))
    End Function
End Module
