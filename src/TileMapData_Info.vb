''' <summary>
''' strTileMapData_Info describes one tile map set: its names, URLs, zoom and year ranges, IDs,
''' caching and axis order. Its private UserWorldFile array, made of nested UserWorldFileList_Info
''' path and strLatLonBox pairs, is reachable only from inside the structure. strTileMapViewInfo
''' wraps one set with visibility, AlphaValue and a transparency flag.
''' </summary>
Public Structure strTileMapData_Info

    Private UserWorldFile() As UserWorldFileList_Info

    Dim Name As String
    Dim Copyright As String
    Dim URL As String
    Dim Tag As String

    ''' <summary>
    ''' Y方向が反転し値が小さいのが右下となっている場合の反転処理を行う
    ''' </summary>
    Dim ReverseF As Boolean

    ''' <summary>
    ''' Minimum and maximum zoom, like StartYear and EndYear, are not checked against each other
    ''' here.
    ''' </summary>
    Dim ZoomLevelMin As Integer
    Dim zoomLevelMax As Integer
    Dim exp As String

    Dim StartYear As Integer
    Dim EndYear As Integer

    Dim ID As String

    Dim IDSub As String

    ''' <summary>
    ''' Web利用の場合に、Temp内にキャッシュファイルを作成し保存する。マップファイルをPCにダウンロードするしないは、
    ''' ユーザーの意識が高い部分が有りそれを区別するために必要とする。
    ''' </summary>
    Dim ChacheFolderEnabled As Boolean

    ''' <summary>
    ''' ファイルの座標系の作成順列法（ZXY、ZYX）
    ''' </summary>
    Dim XYZOrder As enmXYZOrder

    Dim CommentaryURL As String
    Dim LegendURL As String

    Private Structure UserWorldFileList_Info
        Dim FilePath As String
        Dim LatLonBox As strLatLonBox
    End Structure

End Structure


Public Structure strTileMapViewInfo
    Dim Visible As Boolean
    Dim AlphaValue As Integer
    Dim TileMapDataSet As strTileMapData_Info
    Dim TransparentF As Boolean
End Structure
