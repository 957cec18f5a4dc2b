''' <summary>
''' 地図データ（座標系はウェブメルカトル：X=経度、Y=北が小さくなるメルカトル縦座標、単位は度）
''' </summary>
Public Class clsMapData
    Public Map As Map_Info

    ''' <summary>
    ''' The northwest corner (-180, 85.0511) and the southeast corner (180, -85.0511) are converted
    ''' to map coordinates first and then passed to Get_Circumscribed_Rectangle.
    ''' </summary>
    Public Sub New()
        ' 全世界の範囲（緯度±85.0511度でメルカトル縦座標が±180度になる）
        Map.Circumscribed_Rectangle = spatial.Get_Circumscribed_Rectangle(
            spatial.Get_Converted_XY(New PointF(-180, 85.0511), Map), spatial.Get_Converted_XY(New PointF(180, -85.0511), Map))
    End Sub
End Class

Public Structure Map_Info
    ''' <summary>
    ''' 地図全体の外接四角形（地図座標）
    ''' </summary>
    Dim Circumscribed_Rectangle As RectangleF
End Structure
