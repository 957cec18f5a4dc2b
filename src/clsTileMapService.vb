''' <summary>
''' Holds the catalogue of tile layers in insertion order. It works out which tiles cover the
''' screen, maps them to cache file paths and request URLs, and draws cached tiles with alpha,
''' contrast and brightness applied.
''' </summary>
Public Class clsTileMapService
    ''' <summary>
    ''' Holds one boxed strTileMapData_Info per layer, in the order added. Every lookup below walks
    ''' it from index 0, so an entry's position decides which of two equal names or IDs is found and
    ''' the order of tag, ID and list results. The default property indexes it directly, zero-based.
    ''' </summary>
    Private tilemaps As New ArrayList
    ''' <summary>
    ''' Cache file paths whose download failed. Get_TileMap_Image skips every tile whose path is
    ''' listed here.
    ''' </summary>
    Private ErrorFile As New ArrayList
    ''' <summary>
    ''' MapData, ScrData and g are copied in by PrintTMS at the start of each call and read by
    ''' TileMap_Show, Show_Alpha_BackImage and their helpers. They keep the values of the last call,
    ''' so those private methods only work correctly after PrintTMS has set them.
    ''' </summary>
    Private MapData As clsMapData
    ''' <summary>
    ''' ScrData supplies the screen rectangle, the scale used to pick the zoom level, and getSxSy,
    ''' which turns map coordinates into screen pixels for drawing.
    ''' </summary>
    Private ScrData As Screen_info
    ''' <summary>
    ''' g is the surface Show_Alpha_BackImage draws each cached tile onto. PrintTMS replaces it on
    ''' every call.
    ''' </summary>
    Private g As System.Drawing.Graphics
    Private downloadClient As clsWebClient
    ''' <summary>
    ''' Root of the tile cache. PrintTMS draws nothing while it is empty.
    ''' </summary>
    Public tmpFolderName As String
    ''' <summary>
    ''' Appends the built-in catalogue to tilemaps, one block per layer. It then writes the whole of
    ''' tilemaps, including any entries added earlier, to tilemapdata.xml. Calling it twice appends
    ''' every block again, so the second file holds each layer twice, and lookups by name or ID keep
    ''' returning the first copy.
    ''' </summary>
    Private Sub saveTileMapDataXML()
        ' One structure variable is reused for every block. Each Add stores a boxed copy, so
        ' changing TMP afterwards leaves stored entries alone. A field a block does not assign
        ' keeps the value from the block before it.
        Dim TMP As strTileMapData_Info
        TMP.Name = "地理院地図（標準地図）"
        TMP.Copyright = "国土地理院" & vbCrLf & "地理院地図(標準地図)"
        ' Tag groups layers. getTileMapTagList lists each distinct tag once and getTileMapList
        ' filters on it, so the blocks sharing this tag form one group.
        TMP.Tag = "国土地理院地図"
        ' ID together with IDSub is the pair getTileMap_by_ID matches. Several layers share this
        ' ID: getTileMapList_by_ID returns them all, while getTileMapIDlist lists the ID once with
        ' this entry's Tag, since this entry comes first.
        TMP.ID = "gsimap"
        TMP.IDSub = "standard"
        ' ReverseF False keeps the row number as computed, counted from the north. True makes
        ' Get_TileMap_Image request row 2^zoom - row - 1 instead.
        TMP.ReverseF = False
        ' Get_TileMap_Image turns this into a cache folder by dropping everything up to "//" and
        ' changing "/" to "\". Tiles of this layer therefore live under tmpFolderName in a folder
        ' named by host and path, then zoom\column\row plus exp.
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/std/"
        ' TileMap_Show lowers a computed zoom above zoomLevelMax to it, but returns tooMany for
        ' one below ZoomLevelMin. With 2 to 17 here, a computed 19 draws zoom 17 tiles and a
        ' computed 1 draws nothing.
        TMP.ZoomLevelMin = 2
        TMP.zoomLevelMax = 17
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        ' ZXY makes the request URL & zoom & "/" & column & "/" & row & exp, for example
        ' 15/29102/12903.png. The file is stored as 15\29102\12903.png in the cache.
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://maps.gsi.go.jp/?ll=35.682067,139.733627&z=15&base=std&vs=c1j0l0u0"
        TMP.LegendURL = "http://www.gsi.go.jp/common/000058211.pdf"
        tilemaps.Add(TMP)
        '--------------------------
        TMP.Name = "地理院地図（淡色地図）"
        TMP.Copyright = "国土地理院" & vbCrLf & "地理院地図（淡色地図）"
        TMP.Tag = "国土地理院地図"
        TMP.ID = "gsimap"
        TMP.IDSub = "pale"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/pale/"
        ' A minimum of 12 means this layer returns tooMany whenever the view needs a zoom level
        ' under 12, even if the tile count would be small.
        TMP.ZoomLevelMin = 12
        TMP.zoomLevelMax = 17
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://maps.gsi.go.jp/?ll=35.682067,139.733627&z=15&base=pale&vs=c1j0l0u0"
        TMP.LegendURL = "http://www.gsi.go.jp/common/000058211.pdf"
        tilemaps.Add(TMP)


        '--------------------------
        TMP.Name = "地理院地図（白地図）"
        TMP.Copyright = "国土地理院" & vbCrLf & "地理院地図（白地図）"
        TMP.Tag = "国土地理院地図"
        TMP.ID = "gsimap"
        TMP.IDSub = "blank"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/blank/"
        TMP.ZoomLevelMin = 5
        TMP.zoomLevelMax = 14
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://maps.gsi.go.jp/?ll=35.682067,139.733627&z=15&base=blank&vs=c1j0l0u0"
        TMP.LegendURL = "http://www.gsi.go.jp/common/000058211.pdf"
        tilemaps.Add(TMP)

        '--------------------------
        TMP.Name = "地理院地図（English）"
        TMP.Copyright = "国土地理院" & vbCrLf & "地理院地図（English）"
        TMP.Tag = "国土地理院地図"
        TMP.ID = "gsimap"
        TMP.IDSub = "english"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/english/"
        TMP.ZoomLevelMin = 5
        ' With a maximum of 11, closer views reuse zoom 11 tiles stretched to fill the screen. The
        ' drawn size comes from each tile's lat/lon box, not from the zoom level.
        TMP.zoomLevelMax = 11
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://maps.gsi.go.jp/?ll=35.682067,139.733627&z=10&base=english&vs=c1j0l0u0"
        TMP.LegendURL = "http://www.gsi.go.jp/common/000058211.pdf"
        tilemaps.Add(TMP)

        '----------------------------
        TMP.Name = "地理院地図（色別標高図）"
        TMP.Copyright = "国土地理院" & vbCrLf & "地理院地図（色別標高図）"
        TMP.Tag = "国土地理院地図"
        TMP.ID = "gsimap"
        TMP.IDSub = "relief"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/relief/"
        TMP.ZoomLevelMin = 5
        TMP.zoomLevelMax = 15
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://maps.gsi.go.jp/?ll=35.682067,139.733627&z=10&base=english&vs=c1j0l0u0"
        TMP.LegendURL = "http://portal.cyberjapan.jp/site/mapuse4/attension_relief.html"
        tilemaps.Add(TMP)
        '------------------------
        TMP.Name = "最新空中写真"
        TMP.Copyright = "国土地理院" & vbCrLf & "電子国土基本図（オルソ画像）"
        TMP.Tag = "国土地理院空中写真"
        TMP.ID = "gsiortho"
        TMP.IDSub = "ortho"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/ort/"
        TMP.ZoomLevelMin = 2
        TMP.zoomLevelMax = 18
        ' exp is appended to both the request URL and the cache file name, so a layer switches
        ' between ".png" and ".jpg" files only through this field.
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://maps.gsi.go.jp/?ll=35.693413,139.764462&z=12&base=ort&vs=c1j0l0u0"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)

        ' The photo layers in this group share ID and Tag and differ only by IDSub, so
        ' getTileMap_by_ID needs the exact sub-ID to pick one of them.
        TMP.Name = "国土画像情報（第4期：1988～1990年撮影）"
        TMP.Copyright = "国土地理院" & vbCrLf & "国土画像情報（第4期：1988～1990年撮影）"
        TMP.Tag = "国土地理院空中写真"
        TMP.ID = "gsiortho"
        TMP.IDSub = "gazo4"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/gazo4/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 17
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.gsi.go.jp/johofukyu/kani_ortho_1.html"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)
        '--------------------------
        TMP.Name = "国土画像情報（第3期：1984～1986年撮影）"
        TMP.Copyright = "国土地理院" & vbCrLf & "国土画像情報（第3期：1984～1986年撮影）"
        TMP.Tag = "国土地理院空中写真"
        TMP.ID = "gsiortho"
        TMP.IDSub = "gazo3"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/gazo3/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 17
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.gsi.go.jp/johofukyu/kani_ortho_1.html"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)
        '--------------------------
        TMP.Name = "国土画像情報（第2期：1979～1983年撮影）"
        TMP.Copyright = "国土地理院" & vbCrLf & "国土画像情報（第2期：1979～1983年撮影）"
        TMP.Tag = "国土地理院空中写真"
        TMP.ID = "gsiortho"
        TMP.IDSub = "gazo2"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/gazo2/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 17
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.gsi.go.jp/johofukyu/kani_ortho_1.html"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)

        TMP.Name = "国土画像情報（第1期：1974～1978年撮影）"
        TMP.Copyright = "国土地理院" & vbCrLf & "国土画像情報（第1期：1974～1978年撮影）"
        TMP.Tag = "国土地理院空中写真"
        TMP.ID = "gsiortho"
        TMP.IDSub = "gazo1"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/gazo1/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 17
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.gsi.go.jp/johofukyu/kani_ortho_1.html"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)

        '-------------------------------
        TMP.Name = "空中写真（1961～1964年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "空中写真（1961～1964年）"
        TMP.Tag = "国土地理院空中写真"
        TMP.ID = "gsiortho"
        TMP.IDSub = "ort_old10"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/ort_old10/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 17
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://maps.gsi.go.jp/?ll=37.596824,138.273926&z=5&base=std&ls=ort_old10&disp=1&vs=c1j0l0u0"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)
        '--------------------------
        TMP.Name = "空中写真（1945～1950年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "空中写真（1945～1950年）"
        TMP.Tag = "国土地理院空中写真"
        TMP.ID = "gsiortho"
        TMP.IDSub = "ort_USA10"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/ort_USA10/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 17
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://maps.gsi.go.jp/?ll=37.596824,138.273926&z=5&base=std&ls=ort_USA10&disp=1&vs=c1j0l0u0"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)


        ' The thematic layers from here on use their own ID, so getTileMapIDlist gives them a
        ' separate row carrying this entry's Tag.
        TMP.Name = "都市圏活断層図"
        TMP.Copyright = "国土地理院" & vbCrLf & "都市圏活断層図"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "fault"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/AFM/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.gsi.go.jp/bousaichiri/guidebook.html"
        TMP.LegendURL = "http://www.gsi.go.jp/common/000084060.pdf"
        tilemaps.Add(TMP)
        '---------------------------------------------------------
        TMP.Name = "明治期の低湿地"
        TMP.Copyright = "国土地理院" & vbCrLf & "明治期の低湿地"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "swale"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/swale/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.gsi.go.jp/bousaichiri/lc_meiji.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/SWALE_hanrei.pdf"
        tilemaps.Add(TMP)
        '---------------------------------------------------------
        TMP.Name = "土地条件図（数値地図25000（土地条件））"
        TMP.Copyright = "国土地理院" & vbCrLf & "数値地図25000（土地条件）"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "lcm25k_2012"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/lcm25k_2012/"
        TMP.ZoomLevelMin = 10
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.gsi.go.jp/bousaichiri/lc_cd25000.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/lcm25k_2012/lc_legend.pdf"
        tilemaps.Add(TMP)

        TMP.Name = "土地条件図（初期整備版）"
        TMP.Copyright = "国土地理院" & vbCrLf & "土地条件図（初期整備版）"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "LCM25K"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LCM25K/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.gsi.go.jp/bousaichiri/lc_index.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/LCM_hanrei.png"
        tilemaps.Add(TMP)



        TMP.Name = "沿岸海域土地条件図（平成元年以降）"
        TMP.Copyright = "国土地理院" & vbCrLf & "沿岸海域土地条件図（平成元年以降）"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "CCM1"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/CCM1/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/coastmap/index2.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/CCM2_hanrei.pdf"
        tilemaps.Add(TMP)
        '---------------------------------------------------------
        TMP.Name = "沿岸海域土地条件図（昭和63年以前）"
        TMP.Copyright = "国土地理院" & vbCrLf & "沿岸海域土地条件図（昭和63年以前）"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "CCM2"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/CCM2/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/coastmap/index2.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/CCM1_hanrei.pdf"
        tilemaps.Add(TMP)

        '---------------------------------------------------------
        TMP.Name = "治水地形分類図（初版1976～78年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "治水地形分類図（初版1976～78年）"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "LCMFC01"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LCMFC01/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/lcmfc/lcmfc.html"
        TMP.LegendURL = "http://www1.gsi.go.jp/geowww/lcmfc/hanrei.gif"
        tilemaps.Add(TMP)
        '---------------------------------------------------------
        TMP.Name = "治水地形分類図（更新版2007～14年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "治水地形分類図（更新版2007～14年）"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "LCMFC02"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LCMFC02/"
        TMP.ZoomLevelMin = 10
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/lcmfc/lcmfc.html"
        TMP.LegendURL = "http://cyberjapandata.gsi.go.jp/xyz/LCMFC02/fc_legend02.jpg"
        tilemaps.Add(TMP)
        '---------------------------------------------------------
        TMP.Name = "火山土地条件図"
        TMP.Copyright = "国土地理院" & vbCrLf & "火山土地条件図"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "VLCD2"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/VLCD2/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/Volcano/volcano.html"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)

        '---------------------------------------------------------
        TMP.Name = "火山基本図"
        TMP.Copyright = "国土地理院" & vbCrLf & "火山基本図"
        TMP.Tag = "国土地理院主題図"
        TMP.ID = "gsimap_thematicmap"
        TMP.IDSub = "VBM2"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/VBM2/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 17
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/Volcano/volcano.html"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)
        '---------------------------------------------------------
        TMP.Name = "20万分1土地利用図（1982-83年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "20万分1土地利用図（1982-83年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM200K"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM200K/"
        TMP.ZoomLevelMin = 11
        TMP.zoomLevelMax = 14
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-200k.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/lum200k_legend.jpg"
        tilemaps.Add(TMP)

        TMP.Name = "宅地利用動向調査:首都圏（2005年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:首都圏（2005年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "lum4bl_capital2005"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/lum4bl_capital2005/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)

        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:首都圏（2000年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:首都圏（2000年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "lum4bl_capital2000"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/lum4bl_capital2000/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:首都圏（1994年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:首都圏（1994年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        ' A sub-ID containing "/" is matched as the whole string by getTileMap_by_ID. Because the
        ' URL has the same extra level, the cache path nests as LUM4BL\capital1994\ under the host
        ' folder.
        TMP.IDSub = "LUM4BL/capital1994"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/capital1994/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:首都圏（1989年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:首都圏（1989年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/capital1989"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/capital1989/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)

        TMP.Name = "宅地利用動向調査:首都圏（1984年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:首都圏（1984年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/capital1984"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/capital1984/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)

        TMP.Name = "宅地利用動向調査:首都圏（1979年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:首都圏（1979年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/capital1979"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/capital1979/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:首都圏（1974年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:首都圏（1974年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/capital1974"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/capital1974/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:中部圏（2003年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:中部圏（2003年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "lum4bl_chubu2003"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/lum4bl_chubu2003/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:中部圏（1997年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:中部圏（1997年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/chubu1997"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/chubu1997/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:中部圏（1991年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:中部圏（1991年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/chubu1991"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/chubu1991/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:中部圏（1987年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:中部圏（1987年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/chubu1987"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/chubu1987/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:中部圏（1982年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:中部圏（1982年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/chubu1982"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/chubu1982/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:中部圏（1977年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:中部圏（1977年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/chubu1977"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/chubu1977/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)

        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:近畿圏（2008年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:近畿圏（2008年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "lum4bl_kinki2008"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/lum4bl_kinki2008/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:近畿圏（2001年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:近畿圏（2001年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "lum4bl_kinki2001"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/lum4bl_kinki2001/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)


        TMP.Name = "宅地利用動向調査:近畿圏（1996年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:近畿圏（1996年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/kinki1996"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/kinki1996/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:近畿圏（1991年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:近畿圏（1991年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/kinki1991"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/kinki1991/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:近畿圏（1985年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:近畿圏（1985年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/kinki1985"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/kinki1985/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:近畿圏（1979年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:近畿圏（1979年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/kinki1979"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/kinki1979/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------
        TMP.Name = "宅地利用動向調査:近畿圏（1974年）"
        TMP.Copyright = "国土地理院" & vbCrLf & "宅地利用動向調査:近畿圏（1974年）"
        TMP.Tag = "国土地理院土地利用図"
        TMP.ID = "gsimap_landuse"
        TMP.IDSub = "LUM4BL/kinki1974"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/LUM4BL/kinki1974/"
        TMP.ZoomLevelMin = 13
        TMP.zoomLevelMax = 16
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www1.gsi.go.jp/geowww/LandUse/lum-takudo.html"
        TMP.LegendURL = "http://cyberjapan.jp/legend/takuchi_hanrei.png"
        tilemaps.Add(TMP)
        '------------------------------------------------------------------------

        TMP.Name = "空中写真（2011年3月～2011年4月撮影）"
        TMP.Copyright = "国土地理院 東日本大震災被災地" & vbCrLf & "震災直後オルソ画像（2011年3月～2011年4月撮影）"
        TMP.Tag = "国土地理院東日本大震災"
        TMP.ID = "gsiortho_geje"
        TMP.IDSub = "toho1"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/toho1/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 17
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://cyberjapan.jp/info/geje-ort.pdf"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)

        TMP.Name = "空中写真（2011年5月～2012年4月撮影）"
        TMP.Copyright = "国土地理院 東日本大震災被災地" & vbCrLf & "震災後オルソ画像（2011年5月～2012年4月撮影）"
        TMP.Tag = "国土地理院東日本大震災"
        TMP.ID = "gsiortho_geje"
        TMP.IDSub = "toho2"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/toho2/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 18
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://cyberjapan.jp/info/geje-ort.pdf"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)

        TMP.Name = "空中写真（2012年10月～2013年5月撮影）"
        TMP.Copyright = "国土地理院 東日本大震災被災地" & vbCrLf & "震災後オルソ画像（2012年10月～2013年5月撮影）"
        TMP.Tag = "国土地理院東日本大震災"
        TMP.ID = "gsiortho_geje"
        TMP.IDSub = "toho3"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/toho3/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 18
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://cyberjapan.jp/info/geje-ort.pdf"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)

        TMP.Name = "空中写真（2013年9月～2013年12月撮影）"
        TMP.Copyright = "国土地理院 東日本大震災被災地" & vbCrLf & "震災後オルソ画像（2013年9月～2013年12月撮影）"
        TMP.Tag = "国土地理院東日本大震災"
        TMP.ID = "gsiortho_geje"
        TMP.IDSub = "toho4"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/toho4/"
        TMP.ZoomLevelMin = 15
        TMP.zoomLevelMax = 18
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://cyberjapan.jp/info/geje-ort.pdf"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)

        ' With ZoomLevelMin and zoomLevelMax both 18, this layer draws only when the computed zoom
        ' is 18 or more, which is then lowered to 18. Any lower zoom returns tooMany.
        TMP.Name = "災害復興計画基図"
        TMP.Copyright = "国土地理院 東日本大震災被災地" & vbCrLf & "災害復興計画基図"
        TMP.Tag = "国土地理院東日本大震災"
        TMP.ID = "gsiortho_geje"
        TMP.IDSub = "fukkokizu"
        TMP.ReverseF = False
        TMP.URL = "http://cyberjapandata.gsi.go.jp/xyz/fukkokizu/"
        TMP.ZoomLevelMin = 18
        TMP.zoomLevelMax = 18
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://cyberjapan.jp/legend/fukkokizu_description.pdf"
        TMP.LegendURL = "http://cyberjapan.jp/legend/fukkokizu.pdf"
        tilemaps.Add(TMP)

        '------------------------------------------------------------
        TMP.Name = "オープンストリートマップ"
        TMP.Tag = "オープンストリートマップ"
        TMP.Copyright = "オープンストリートマップ"
        TMP.ReverseF = False
        TMP.ID = "openstreetmap"
        TMP.IDSub = ""
        ' This URL has no path after the host, so its cache folder is just the host name under
        ' tmpFolderName.
        TMP.URL = "http://tile.openstreetmap.org/"
        TMP.ZoomLevelMin = 2
        TMP.zoomLevelMax = 18
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = True
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "https://openstreetmap.jp/"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)
        '------------------------------------------------------
        TMP.Name = "沖縄1948年米軍作成1/4800"
        TMP.Copyright = "GIS沖縄研究室" & vbCrLf & "1948年米軍作成1/4800"
        TMP.Tag = "沖縄1948年米軍作成"
        TMP.ID = "AMS_map_Tiles"
        TMP.IDSub = ""
        TMP.ReverseF = False
        TMP.URL = "http://www.gis-okinawa.jp/AMS_map_Tiles/"
        TMP.ZoomLevelMin = 8
        TMP.zoomLevelMax = 17
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = False
        ' For this entry the cache tree is zoom\row\column.png, so its folders are keyed by row
        ' rather than by column, unlike the ZXY layers.
        TMP.XYZOrder = enmXYZOrder.ZYX
        TMP.CommentaryURL = "http://www.gis-okinawa.jp/index.html"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)
        '----------------------------------------------------------
        TMP.Name = "日本シームレス地質図"
        TMP.Copyright = "産総研地質調査総合センター" & vbCrLf & "20万分の1日本シームレス地質図"
        TMP.Tag = "20万分の1日本シームレス地質図"
        TMP.ID = "seamless"
        TMP.IDSub = ""
        TMP.ReverseF = False
        ' With an https URL the scheme is still dropped up to "//", so the cache folder has the
        ' same shape as for the http layers.
        TMP.URL = "https://gbank.gsj.jp/seamless/tilemap/basic/glfn/"
        TMP.ZoomLevelMin = 8
        TMP.zoomLevelMax = 13
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = False
        TMP.XYZOrder = enmXYZOrder.ZYX
        TMP.CommentaryURL = "https://gbank.gsj.jp/seamless/"
        TMP.LegendURL = "https://gbank.gsj.jp/seamless/legend.html"
        tilemaps.Add(TMP)

        '---------------------------------------------------------------------------------------------------
        TMP.Name = "歴史的農業環境WMS配信サービス(関東平野)"
        TMP.Copyright = "独立行政法人農業環境技術研究所/農業・食品産業技術研究機構" & vbCrLf & "歴史的農業環境WMS配信サービス(関東平野)"
        TMP.Tag = "歴史的農業環境WMS配信サービス(関東平野)"
        TMP.ID = "habs"
        TMP.IDSub = ""
        TMP.ReverseF = False
        TMP.URL = "http://www.finds.jp/ws/tmc/1.0.0/Kanto_Rapid-900913-L/"
        ' A minimum of 0 allows zoom 0, where the whole world is one column and one row, so such a
        ' view needs a single tile.
        TMP.ZoomLevelMin = 0
        TMP.zoomLevelMax = 16
        TMP.exp = ".jpg"
        TMP.ChacheFolderEnabled = False
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.finds.jp/wsdocs/hawms/kanto/index.html.ja"
        TMP.LegendURL = "http://habs.dc.affrc.go.jp/habs_faq.html"
        tilemaps.Add(TMP)
        '---------------------------------------------------------------------------------------------------
        TMP.Name = "基盤地図情報WMS配信サービス"
        TMP.Copyright = "独立行政法人農業・食品産業技術研究機構" & vbCrLf & "基盤地図情報WMS配信サービス"
        TMP.Tag = "基盤地図情報WMS配信サービス"
        TMP.ID = "kbn"
        TMP.IDSub = ""
        TMP.ReverseF = False
        TMP.URL = "http://www.finds.jp/ws/tmc/1.0.0/KBN25000ANF-900913-L/"
        TMP.ZoomLevelMin = 14
        TMP.zoomLevelMax = 18
        TMP.exp = ".png"
        TMP.ChacheFolderEnabled = False
        TMP.XYZOrder = enmXYZOrder.ZXY
        TMP.CommentaryURL = "http://www.finds.jp/wsdocs/kibanwms/index.html.ja"
        TMP.LegendURL = ""
        tilemaps.Add(TMP)



        ' tilemapXML_info wraps the catalogue as a typed array of strTileMapData_Info, in
        ' catalogue order, for XmlSerializer. The writer below uses UTF-8 without a byte-order
        ' mark.
        Dim df As New tilemapXML_info
        ' An upper bound of Count - 1 gives exactly Count slots. An empty catalogue gives a
        ' zero-length array rather than an error.
        ReDim df.TileMapData(tilemaps.Count - 1)
        For n As Integer = 0 To tilemaps.Count - 1
            ' Item returns Object, and the implicit conversion unboxes a copy of each stored
            ' structure.
            df.TileMapData(n) = tilemaps.Item(n)
        Next

        '保存用のXmlSerializerオブジェクトの作成.
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(tilemapXML_info))
        ' The file goes in the current working directory, which can differ from the program
        ' folder.
        Dim myFilePath As String = System.IO.Directory.GetCurrentDirectory & "\tilemapdata.xml"
        '書き込むファイルが既に存在している場合は、上書きする.
        Dim writer As New System.IO.StreamWriter(myFilePath, False, New System.Text.UTF8Encoding(False))

        'シリアル化し書き込む.
        serializer.Serialize(writer, df)
        'ファイルを閉じる.
        writer.Close()


    End Sub
    ''' <summary>
    ''' No duplicate check is made. Lookups by name or ID return the first match, so a later entry
    ''' with the same name or ID is never found by them.
    ''' </summary>
    Public Sub AddTileMap(ByRef TMP As strTileMapData_Info)
        ' TMP is ByRef but only read. ArrayList.Add boxes a copy, so later changes to the caller's
        ' variable do not reach the stored entry.
        tilemaps.Add(TMP)
    End Sub
    ''' <summary>
    ''' Each tag appears once, in the order it is first met in the catalogue.
    ''' </summary>
    Public Function getTileMapTagList() As ArrayList
        ' An empty catalogue returns an empty list here, unlike getTileMapList, which returns
        ' Nothing.
        Dim TagList As New ArrayList
        For n As Integer = 0 To tilemaps.Count - 1
            Dim tmp As strTileMapData_Info = tilemaps.Item(n)
            ' IndexOf compares with Equals, so tags that differ only in case or in character width
            ' count as different tags.
            If TagList.IndexOf(tmp.Tag) = -1 Then
                TagList.Add(tmp.Tag)
            End If
        Next
        Return TagList
    End Function
    ''' <summary>
    ''' Walks the catalogue in order. When no entry matches, Nothing becomes a strTileMapData_Info
    ''' with every field at its default, so its URL is Nothing. TileMap_Show treats that as equal to
    ''' "" and returns NoImage.
    ''' </summary>
    Public Function getTileMap_by_Name(ByVal checkName As String) As strTileMapData_Info
        Dim tmp As strTileMapData_Info
        For n As Integer = 0 To tilemaps.Count - 1
            tmp = CType(tilemaps.Item(n), strTileMapData_Info)
            ' Only the first entry with an equal name is returned.
            If tmp.Name = checkName Then Return tmp
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup as getTileMap_by_Name, but on the pair ID and IDSub. A miss gives the default
    ''' structure, not an error.
    ''' </summary>
    Public Function getTileMap_by_ID(ByVal ID As String, ByVal IDSub As String) As strTileMapData_Info
        Dim tmp As strTileMapData_Info
        For n As Integer = 0 To tilemaps.Count - 1
            tmp = CType(tilemaps.Item(n), strTileMapData_Info)
            ' ID and IDSub must both match exactly. Entries with no sub-ID use "", and some
            ' sub-IDs contain "/".
            If tmp.ID = ID And tmp.IDSub = IDSub Then Return tmp
        Next
        Return Nothing
    End Function
    Public ReadOnly Property TileMapCount() As Integer
        Get
            Return tilemaps.Count
        End Get
    End Property
    ''' <summary>
    ''' n is zero-based, from 0 to TileMapCount - 1, in insertion order. Outside that range
    ''' ArrayList.Item throws ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property getTileMap(ByVal n As Integer) As strTileMapData_Info
        Get
            Dim tmp As Object = tilemaps.Item(n)
            If tmp Is Nothing Then Return Nothing
            ' The cast unboxes a copy, so changing the returned value does not change the stored
            ' catalogue entry.
            Return CType(tmp, strTileMapData_Info)
        End Get
    End Property

    ''' <summary>
    ''' Collects the entries whose Tag equals checkTag, in catalogue order. The array is first sized
    ''' for the whole catalogue and then trimmed to the matches: with 50 entries of which 6 match,
    ''' it starts with 50 slots and ReDim Preserve cuts it to 6.
    ''' </summary>
    Public Function getTileMapList(ByVal checkTag As String) As strTileMapData_Info()
        ' For an empty catalogue the bound is -1, which gives a zero-length array and skips the
        ' loop.
        Dim outtilemaps(tilemaps.Count - 1) As strTileMapData_Info
        Dim ListTile As Integer = 0
        Dim Search As Boolean
        For n As Integer = 0 To tilemaps.Count - 1
            Dim tm As strTileMapData_Info = tilemaps.Item(n)
            Search = True
            ' An empty checkTag returns the whole catalogue.
            If checkTag <> "" Then
                If tm.Tag <> checkTag Then Search = False
            End If
            If Search Then
                outtilemaps(ListTile) = tm
                ListTile += 1
            End If
        Next
        ' When nothing matches, the result is Nothing rather than an empty array. This includes an
        ' empty catalogue, so callers must test for Nothing.
        If ListTile = 0 Then
            outtilemaps = Nothing
        Else
            ReDim Preserve outtilemaps(ListTile - 1)
        End If
        Return outtilemaps
    End Function
    ''' <summary>
    ''' Same pattern as getTileMapList but matching ID only, so every sub-ID under one ID comes
    ''' back, in catalogue order.
    ''' </summary>
    Public Function getTileMapList_by_ID(ByVal ID As String) As strTileMapData_Info()
        Dim outtilemaps(tilemaps.Count - 1) As strTileMapData_Info
        Dim ListTile As Integer = 0

        For n As Integer = 0 To tilemaps.Count - 1
            Dim tm As strTileMapData_Info = tilemaps.Item(n)

            If tm.ID = ID Then
                outtilemaps(ListTile) = tm
                ListTile += 1
            End If
        Next
        ' When no entry has this ID, the result is Nothing rather than an empty array.
        If ListTile = 0 Then
            outtilemaps = Nothing
        Else
            ReDim Preserve outtilemaps(ListTile - 1)
        End If
        Return outtilemaps
    End Function
    ''' <summary>
    ''' Each ID is listed once, with the Tag of the first entry that has it.
    ''' </summary>
    Public Function getTileMapIDlist()
        ' getTileMapIDlist has no As clause, so it returns Object: an array of strID_TagList_info,
        ' or Nothing for an empty catalogue. Callers must cast it.
        Dim outtilemaps(tilemaps.Count - 1) As strID_TagList_info
        ' strlist records the IDs already listed. Its unfilled slots are Nothing, so an entry
        ' whose ID is Nothing matches one of them and is never listed.
        Dim strlist(tilemaps.Count - 1) As String

        Dim ListTile As Integer = 0

        For n As Integer = 0 To tilemaps.Count - 1
            Dim tm As strTileMapData_Info = tilemaps.Item(n)
            ' Array.IndexOf uses Equals, so the search is exact and case-sensitive. It scans
            ' strlist once per entry, so the work grows with the square of the catalogue size.
            If Array.IndexOf(strlist, tm.ID) = -1 Then
                strlist(ListTile) = tm.ID
                outtilemaps(ListTile).ID = tm.ID
                outtilemaps(ListTile).Tag = tm.Tag

                ListTile += 1
            End If

        Next
        If ListTile = 0 Then
            outtilemaps = Nothing
        Else
            ReDim Preserve outtilemaps(ListTile - 1)
        End If
        Return outtilemaps
    End Function
    ''' <summary>
    ''' OK when every tile on screen was drawn from the cache. NoImage when no cache folder is set,
    ''' the layer has no URL, or no tile entry was produced. shortageImage when at least one tile
    ''' was downloading or could not be read. tooMany when the zoom is below the layer's minimum or
    ''' more than MaxTileNumber tiles would be needed.
    ''' </summary>
    Public Enum TileMapReturnValue
        OK = 1
        NoImage = -1
        shortageImage = -2
        tooMany = -3
    End Enum
    ''' <summary>
    ''' Draws one layer. It stores the graphics, map and screen data in fields, then hands the layer
    ''' and the drawing settings to TileMap_Show and returns its result. AlphaValue, Contrast and
    ''' Brightness are divided by 100 in Show_Alpha_BackImage, and BackImageSpeed shifts the zoom
    ''' level in half steps around the value 4.
    ''' </summary>
    Public Function PrintTMS(ByRef _g As System.Drawing.Graphics, ByRef TileMap As strTileMapData_Info, ByVal TranparentF As Boolean, ByVal AlphaValue As Integer, ByVal Contrast As Single, ByVal Brightness As Single, ByVal BackImageSpeed As Integer, ByRef _MapData As clsMapData, ByRef _ScrData As Screen_info) As TileMapReturnValue
        ' These fields are set before TileMap_Show runs because Show_Alpha_BackImage reads g,
        ' MapData and ScrData from them rather than from parameters.
        MapData = _MapData
        g = _g
        ScrData = _ScrData
        Dim ff As TileMapReturnValue = clsTileMapService.TileMapReturnValue.NoImage


        ' A URL must end with "/". ZoomLevel & "/" and the tile indices are appended to it
        ' directly, and the cache folder path is taken from it.
        ' When no cache folder is set, nothing is drawn and NoImage is returned.
        If tmpFolderName <> "" Then
            ff = TileMap_Show(TileMap, TranparentF, AlphaValue, Contrast, Brightness, BackImageSpeed) 'タイルマップを表示（キャッシュモード）

        End If
        ' ZXY requests zoom/x/y+exp. ZYX, used by some entries below, requests zoom/y/x+exp.
        Return ff
    End Function

    ''' <summary>
    ''' 画面に入るタイルを表示する。キャッシュにないタイルはダウンロードを始め、shortageImageを返す。
    ''' </summary>
    Private Function TileMap_Show(ByRef TileMap As strTileMapData_Info, ByVal TranparentF As Boolean, ByVal AlphaValue As Integer, ByVal Contrast As Single, ByVal Brightness As Single, ByVal BackImageSpeed As Integer) As TileMapReturnValue
        ' A layer with no URL draws nothing, and this includes the default value from a failed
        ' lookup. It is checked before any zoom or tile work, because the cache folder and request
        ' URLs are built from the URL.
        If TileMap.URL = "" Then Return TileMapReturnValue.NoImage
        ' The screen rectangle's top-left and bottom-right corners are turned back into latitude
        ' and longitude, giving the area whose tiles are needed.
        Dim Rect As RectangleF = ScrData.ScrRectangle
        Dim ScrLatLonBox As New strLatLonBox(New strLatLon(spatial.Get_Reverse_XY(New PointF(Rect.Left, Rect.Top), MapData.Map)),
                                             New strLatLon(spatial.Get_Reverse_XY(New PointF(Rect.Right, Rect.Bottom), MapData.Map)))
        ' 256ピクセルのタイルが画面の縮尺に合うズームレベルを、解像度(1:粗～6:密)で半段ずつ増減する
        Dim ZoomLevel As Integer = CInt(Math.Round(Math.Log(360 * ScrData.MapScreen_Scale.Width / (Rect.Width * 256), 2) + (BackImageSpeed - 4) / 2))
        ' The zoom level is log2(360 * MapScreen_Scale.Width / (Rect.Width * 256)) plus
        ' (BackImageSpeed - 4) / 2, rounded by Math.Round, which rounds halves to even. If the log
        ' is 12, speed 4 gives 12, speed 6 gives 13, and speed 1 gives 10.5, which rounds to 10. A
        ' result above the layer's maximum is lowered to it here.
        If ZoomLevel > TileMap.zoomLevelMax Then ZoomLevel = TileMap.zoomLevelMax
        ' OrElse skips the tile count when the zoom is already too low. The count is the estimate
        ' from Get_TileMap_Image_Number, so an oversized view is refused before anything is
        ' listed, downloaded or drawn.
        If ZoomLevel < TileMap.ZoomLevelMin OrElse Get_TileMap_Image_Number(ZoomLevel, ScrLatLonBox) > MaxTileNumber Then
            Return TileMapReturnValue.tooMany
        End If
        ' FileNum and TileFile_Data are filled by Get_TileMap_Image through ByRef. FileNum is the
        ' number of usable entries, which can be less than the array length.
        Dim FileNum As Long
        Dim TileFile_Data() As TileFile_Data_Info = Nothing
        Get_TileMap_Image(TileMap, ZoomLevel, ScrLatLonBox, FileNum, TileFile_Data)
        ' When every tile in view is listed in ErrorFile, no entry is made and NoImage is returned
        ' rather than shortageImage.
        If FileNum <= 0 Then Return TileMapReturnValue.NoImage
        ' ShortageF is set by any tile that is not drawn in this call. One missing tile turns the
        ' whole result into shortageImage, while the other tiles are still drawn.
        Dim ShortageF As Boolean = False
        For i As Integer = 0 To CInt(FileNum) - 1
            With TileFile_Data(i)
                ' An empty URL means the file was found in the cache. A draw failure, such as a
                ' half-written file, still counts as a shortage.
                If .URL = "" Then
                    If Show_Alpha_BackImage(TranparentF, AlphaValue, Contrast, Brightness, .Fname, .LatLonBox) = False Then ShortageF = True
                Else
                    ' A tile not yet cached is only requested here, and nothing is drawn for it in
                    ' this call. It can be drawn once a later call finds the file in the cache.
                    DownloadPng(AlphaValue, .URL, .Fname, .LatLonBox)
                    ShortageF = True
                End If
            End With
        Next
        If ShortageF Then Return TileMapReturnValue.shortageImage
        Return TileMapReturnValue.OK
    End Function
    ''' <summary>
    ''' Compared with the estimate before any tile is listed. At 150, a view of 10 by 15 tiles
    ''' passes and one of 11 by 14 (154) does not.
    ''' </summary>
    Private Const MaxTileNumber As Integer = 150 '一度に表示するタイルの上限

    ''' <summary>
    ''' Starts one download of URL into filename, the cache path from Get_TileMap_Image, whose
    ''' folder that method has created if it was missing. AlphaValue is stored on the client
    ''' alongside the file name.
    ''' </summary>
    Private Sub DownloadPng(ByVal AlphaValue As Integer, ByVal URL As String, ByVal filename As String, ByVal TileLatLonBox As strLatLonBox)
        ' Each call makes a new client and overwrites the field. Only the most recent client stays
        ' reachable through downloadClient.
        downloadClient = New clsWebClient
        ' The file name is stored on the client so the completion handler, which receives only
        ' sender and event arguments, knows which file to check and delete.
        downloadClient.filename = filename
        downloadClient.AlphaValue = AlphaValue
        ' The handler is attached to each new client before the download starts, so the completion
        ' event cannot fire before anything is listening.
        AddHandler downloadClient.DownloadFileCompleted, AddressOf downloadClient_DownloadFileCompleted
        ' The URL string becomes a Uri here. A malformed URL throws at this point, before any
        ' transfer begins.
        downloadClient.DownloadFileAsync(New Uri(URL), downloadClient.filename)
    End Sub
    ''' <summary>
    ''' Each download's completion is matched through sender, not the downloadClient field. That
    ''' field is replaced on every DownloadPng call, so overlapping downloads still clean up their
    ''' own file.
    ''' </summary>
    Private Sub downloadClient_DownloadFileCompleted(ByVal sender As Object, ByVal e As ComponentModel.AsyncCompletedEventArgs)
        ' sender is the clsWebClient that finished. DownloadPng attaches this handler only to
        ' clsWebClient instances.
        Dim client As clsWebClient = CType(sender, clsWebClient)
        ' A successful download needs no action. The file is now in the cache folder, and the next
        ' Get_TileMap_Image call finds it and clears that tile's URL.
        If e.Cancelled = True Then
        ElseIf e.Error IsNot Nothing Then
            ' On error the partial file is deleted and its path added to ErrorFile so it is not
            ' requested again. A failed download that never created the file is not recorded, so
            ' that tile will be requested again. A cancelled download is left as is.
            If System.IO.File.Exists(client.filename) Then
                System.IO.File.Delete(client.filename)
                ' ErrorFile holds full cache paths, the same strings Get_TileMap_Image builds as
                ' TilePath, so its exact-string match skips this tile.
                ErrorFile.Add(client.filename)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws one cached tile file stretched over the screen rectangle of its lat/lon box. A colour
    ''' matrix applies contrast, brightness and alpha, and light colours are optionally keyed out.
    ''' Returns True when drawn and False when the file cannot be loaded or drawn.
    ''' </summary>
    Private Function Show_Alpha_BackImage(ByVal TranparentF As Boolean, ByVal AlphaValue As Integer, ByVal Contrast As Single, ByVal Brightness As Single, ByVal FilePath As String, ByVal TileLatLonBox As strLatLonBox) As Boolean
        ' The north-west and south-east corners go from latitude/longitude to map coordinates and
        ' then to screen pixels. The tile is drawn between them, so its on-screen size follows the
        ' map projection, not the image's own size.
        Dim ImageStart As PointF = ScrData.getSxSy(spatial.Get_Converted_XY(TileLatLonBox.NorthWest.toPointF, MapData.Map))
        Dim ImageEnd As PointF = ScrData.getSxSy(spatial.Get_Converted_XY(TileLatLonBox.SouthEast.toPointF, MapData.Map))

        ' The +1 makes neighbouring tiles overlap by one pixel so no gap shows between them. The
        ' Single values are rounded to Integer on assignment.
        Dim SizeX As Integer = ImageEnd.X - ImageStart.X + 1
        Dim SizeY As Integer = ImageEnd.Y - ImageStart.Y + 1
        ' img starts as Nothing so the Catch block can tell whether the file was opened before the
        ' failure, and dispose it only then.
        Dim img As Image = Nothing
        Try
            '画像を取り込む
            img = Image.FromFile(FilePath)
            '輝度、コントラストから変換式を求める
            Dim dblBright As Single = Brightness / 100
            ' The contrast factor is ((100 + Contrast) / 100) squared. Contrast 0 gives 1
            ' (unchanged), 50 gives 2.25, and -100 gives 0.
            Dim dblContrast As Single = (100 + Contrast) / 100
            dblContrast = dblContrast * dblContrast
            Dim dblConst As Single = 1 / 2 * (1.0 - dblContrast)
            'RGB（各色0 - 1.0）、透明度、γ（0 - 1.0）での色調補正
            Dim myColorMatrix As New System.Drawing.Imaging.ColorMatrix( _
               New Single()() _
               { _
                   New Single() {dblContrast, 0.0F, 0.0F, 0.0F, 0.0F}, _
                   New Single() {0.0F, dblContrast, 0.0F, 0.0F, 0.0F}, _
                   New Single() {0.0F, 0.0F, dblContrast, 0.0F, 0.0F}, _
                   New Single() {0.0F, 0.0F, 0.0F, (AlphaValue / 100), 0.0F}, _
                   New Single() {dblBright, dblBright, dblBright, 0.0F, 1.0F} _
               })
            ' The matrix scales each colour channel by the contrast factor, multiplies alpha by
            ' AlphaValue / 100, and adds Brightness / 100 to each channel, all on a 0 to 1 scale.
            ' With Contrast 0, Brightness 20 and AlphaValue 50, a channel of 0.4 becomes 0.6 and
            ' an opaque pixel is drawn at half opacity.
            Dim ia As New System.Drawing.Imaging.ImageAttributes
            ia.SetColorMatrix(myColorMatrix)
            ' TranparentF turns on the colour key set below. Without it, every pixel keeps the
            ' alpha given by the matrix.
            If TranparentF Then
                Dim myColor As System.Drawing.Color
                Dim myColort As System.Drawing.Color
                myColort = System.Drawing.Color.FromArgb(255, 255, 255)
                ' A pixel is keyed out only if its red, green and blue all lie from 150 to 255.
                ' For example, (200, 200, 200) disappears, while (200, 100, 255) stays visible
                ' because its green is below 150.
                myColor = System.Drawing.Color.FromArgb(150, 150, 150)
                ' The colour key spans 150 to 255 on each channel. Light pixels in that range,
                ' including white backgrounds, are drawn fully transparent.
                ia.SetColorKey(myColor, myColort)
            End If

            ' The whole source image, in pixels, is scaled into the destination rectangle with the
            ' attributes applied. The rectangle's corner comes from CInt, which rounds halves to
            ' even.
            g.DrawImage(img, New Rectangle(CInt(ImageStart.X), CInt(ImageStart.Y), SizeX, SizeY), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
            ' ia is made fresh for each tile, so it is released right after its one draw.
            ia.Dispose()
            ' Image.FromFile keeps the file open until Dispose, so the cached file cannot be
            ' replaced or deleted before this call.
            img.Dispose()
            Return True
        Catch ex As Exception
            ' A missing, partial or unreadable tile file returns False and nothing is drawn.
            If img IsNot Nothing Then img.Dispose()
            Return False
        End Try
    End Function

    'ズームレベルと、表示範囲(Lat,Lon))から画像の取得数を算出
    Private Function Get_TileMap_Image_Number(ByVal ZoomLevel As Single, ByVal ScrLatLonBox As strLatLonBox) As Long
        Dim ImgStart As Point
        Dim ImgEnd As Point
        ' The NW corner gives the first column and row, and the SE corner gives the last.
        ImgStart = Get_TileMap_Image_Code(ZoomLevel, ScrLatLonBox.NorthWest)
        ' The screen's south-east corner gives the last column and row. With NW at (29100, 12900)
        ' and SE at (29102, 12904), the count is 3 columns by 5 rows, 15 tiles.
        ImgEnd = Get_TileMap_Image_Code(ZoomLevel, ScrLatLonBox.SouthEast)
        Dim ImgNumX As Integer
        Dim ImgNumY As Integer
        ' A start column greater than the end column means the view crosses the 180° meridian, so
        ' the count wraps around 2^zoom. At zoom 2 (4 columns), start 3 and end 0 give 0 + 4 - 3 +
        ' 1 = 2 columns. Rows never wrap.
        If ImgStart.X > ImgEnd.X Then
            ImgNumX = ImgEnd.X + 2 ^ ZoomLevel - ImgStart.X + 1
        Else
            ImgNumX = ImgEnd.X - ImgStart.X + 1
        End If
        ImgNumY = ImgEnd.Y - ImgStart.Y + 1
        ' The product is taken as Long so a large column count times row count does not overflow
        ' Integer.
        Return CLng(ImgNumX) * CLng(ImgNumY)
    End Function
    'ズームレベルと緯度経度から、タイルの番号を求める
    Private Function Get_TileMap_Image_Code(ByVal ZoomLevel As Integer, ByVal LatLon As strLatLon) As System.Drawing.Point
        ' Assigning Nothing sets the result Point to (0, 0) before both parts are overwritten.
        Get_TileMap_Image_Code = Nothing
        ' Latitude ±90 would make the tangent infinite, so it is clamped to ±89.9999 first.
        ' Latitudes above about 85.05° still give rows outside 0 to 2^zoom - 1, and
        ' check_TileMap_XY clamps those.
        If LatLon.Latitude <= -90 Or 90 <= LatLon.Latitude Then
            ' Math.Sign keeps the hemisphere: -90 becomes -89.9999 and 90 becomes 89.9999.
            LatLon.Latitude = Math.Sign(LatLon.Latitude) * 89.9999
        End If
        ' This is the Web Mercator column: floor((lon / 180 + 1) * 2^zoom / 2). At zoom 15,
        ' longitude 139.733627 gives 1.776298 * 16384 = 29102.9, so column 29102. Longitude 180
        ' gives 2^zoom, one past the last column, and check_TileMap_XY wraps it to 0.
        Get_TileMap_Image_Code.X = Int((LatLon.Longitude / 180 + 1) * (2 ^ ZoomLevel) / 2)
        ' The row is (π - ln(tan(45° + lat / 2))) * 2^zoom / (2π), with row 0 at the north. At
        ' zoom 1, latitude 0 gives tan 45° = 1, ln 1 = 0, and π * 2 / 2π = 1, so row 1.
        Get_TileMap_Image_Code.Y = Int((-Math.Log(Math.Tan((45 + LatLon.Latitude / 2) * Math.PI / 180)) + Math.PI) * (2 ^ ZoomLevel) / (2 * Math.PI))
    End Function
    Private Structure UserGazoFile_Info
        Dim Fname As String
        Dim LatLonBox As strLatLonBox
    End Structure

    'キャッシュフォルダ関連//////////////////////////////

    Private Structure TileFile_Data_Info
        ''' <summary>
        ''' One entry per tile: the local cache path, the tile's lat/lon box, and the URL to fetch.
        ''' </summary>
        Dim Fname As String
        ''' <summary>
        ''' LatLonBox is the tile's own extent, computed from its unwrapped column.
        ''' Show_Alpha_BackImage turns it into screen pixels.
        ''' </summary>
        Dim LatLonBox As strLatLonBox
        ''' <summary>
        ''' URL is cleared to "" when the file already exists in the cache. TileMap_Show draws those
        ''' entries and downloads the rest.
        ''' </summary>
        Dim URL As String
    End Structure

    ''' <summary>
    ''' Lists the tiles covering ScrLatLonBox at ZoomLevel. For each column and row it works out the
    ''' adjusted indices, the cache path, the request URL and the lat/lon box, skips paths in
    ''' ErrorFile, creates missing cache folders, and marks already cached tiles by clearing their
    ''' URL. FileNum returns the number of entries filled.
    ''' </summary>
    Private Sub Get_TileMap_Image(ByRef TileMap As strTileMapData_Info, ByVal ZoomLevel As Integer, ByVal ScrLatLonBox As strLatLonBox, ByRef FileNum As Long, ByRef TileFile_Data() As TileFile_Data_Info)
        Dim ImgStart As Point
        Dim ImgEnd As Point

        Dim exp As String
        Dim FileNumCount As Long
        Dim TileFolder As String

        ' The estimate from Get_TileMap_Image_Number sizes the array. The corners are then
        ' computed again to give the loop bounds.
        FileNum = Get_TileMap_Image_Number(ZoomLevel, ScrLatLonBox)
        ImgStart = Get_TileMap_Image_Code(ZoomLevel, ScrLatLonBox.NorthWest)
        ImgEnd = Get_TileMap_Image_Code(ZoomLevel, ScrLatLonBox.SouthEast)
        ' A negative count leaves TileFile_Data and FileNum as computed and does no work.
        If FileNum < 0 Then Exit Sub
        'マップの区画分
        ReDim TileFile_Data(FileNum)
        ' exp is read once and is appended to both the cache file name and the request URL.
        exp = TileMap.exp
        FileNumCount = 0
        ' Columns run west to east and, within each column, rows run north to south, so entries
        ' are ordered column by column.
        For I As Integer = ImgStart.X To ImgEnd.X
            For J As Integer = ImgStart.Y To ImgEnd.Y
                Dim II As Integer = I
                Dim JJ As Integer = J
                ' T keeps the column before check_TileMap_XY wraps it. The lat/lon box is built
                ' from T, so a tile past the 180° meridian is placed beside the screen area, while
                ' II (the wrapped column) names the file and the URL.
                Dim T As Integer = II

                ' check_TileMap_XY adjusts II and JJ in place. A column equal to 2^zoom, which
                ' longitude 180 gives, becomes 0, and rows are clamped into range.
                Call check_TileMap_XY(ZoomLevel, II, JJ)
                Dim YY As Integer
                ' ReverseF flips the row for servers that count rows from the south. At zoom 3,
                ' row 1 becomes 8 - 1 - 1 = 6.
                If TileMap.ReverseF = True Then
                    YY = CInt(2 ^ (ZoomLevel) - JJ - 1)
                Else
                    YY = JJ
                End If
                '相対フォルダ
                TileFolder = System.IO.Path.Combine(tmpFolderName, Mid(TileMap.URL, InStr(TileMap.URL, "//") + 2).Replace("/", "\"))
                ' TileFolder is tmpFolderName joined with the URL after "//", with "/" turned into
                ' "\". For a URL whose part after "//" is host/a/b/, the folder is ...\host\a\b\,
                ' which already ends in "\", so the zoom level can be appended directly.
                Dim TilePath As String = TileFolder
                'キャッシュフォルダ
                Select Case TileMap.XYZOrder


                    ' ZXY stores zoom\x\y+exp and ZYX stores zoom\y\x+exp. The folder holds every
                    ' level except the last index, and the last index becomes the file name. This
                    ' keeps the cache tree in the same order as the server path.
                    Case enmXYZOrder.ZXY
                        ' For example, zoom 15, column 29102, row 12903 and ".png" give the folder
                        ' ...\15\29102 and the file ...\15\29102\12903.png.
                        TileFolder = TileFolder & ZoomLevel & "\" & II
                        ' TilePath is the full cache file path for this tile. It is also the key
                        ' checked against ErrorFile.
                        TilePath = TileFolder & "\" & YY & exp
                    ' ZYX uses the row for the folder and the column for the file name, matching
                    ' its URL order.
                    Case enmXYZOrder.ZYX
                        TileFolder = TileFolder & ZoomLevel & "\" & YY
                        TilePath = TileFolder & "\" & II & exp
                End Select
                Dim folder As Boolean


                ' The folder's existence is read before it may be created below.
                folder = System.IO.Directory.Exists(TileFolder)
                ' Paths in ErrorFile get no entry at all. A tile whose download failed once is
                ' therefore not listed again for the life of this object.
                If ErrorFile.IndexOf(TilePath) = -1 Then


                    ' Get_TileMap_IdoKedo writes straight into this entry's LatLonBox through
                    ' ByRef.
                    Call Get_TileMap_IdoKedo(ZoomLevel, T, JJ, TileFile_Data(FileNumCount).LatLonBox)
                    ' Fname is the same path checked against ErrorFile, so DownloadPng saves to,
                    ' and the error handler records, exactly this string.
                    TileFile_Data(FileNumCount).Fname = TilePath
                    ' The URL uses YY, which is flipped when ReverseF is set. The lat/lon box
                    ' above uses JJ, because it is always computed in top-down row numbering.
                    TileFile_Data(FileNumCount).URL = TileMap.URL & ZoomLevel & "/"
                    Select Case TileMap.XYZOrder
                        Case enmXYZOrder.ZXY
                            TileFile_Data(FileNumCount).URL = TileFile_Data(FileNumCount).URL & II & "/" & YY & exp
                        Case enmXYZOrder.ZYX
                            TileFile_Data(FileNumCount).URL = TileFile_Data(FileNumCount).URL & YY & "/" & II & exp
                    End Select


                    If folder Then
                        If System.IO.File.Exists(TilePath) Then
                            ' An empty URL marks the tile as already cached, so it needs no
                            ' download. Folder and file existence are both checked because a
                            ' missing folder means the file cannot exist.
                            TileFile_Data(FileNumCount).URL = ""
                        End If
                    Else
                        ' When the folder is missing it is created here and the URL is kept, so
                        ' the tile is downloaded into it.
                        clsGeneric.MakeFolder(TileFolder)
                    End If
                    ' The counter advances only for tiles that got an entry. Listed entries
                    ' therefore stay contiguous from index 0, and skipped tiles leave no gaps.
                    FileNumCount += 1
                End If
            Next J
        Next I
        ' The count of filled entries is returned. It can be smaller than the earlier estimate
        ' because ErrorFile entries are skipped, so callers must use FileNum rather than the array
        ' length.
        FileNum = FileNumCount
    End Sub

    'ズームレベルとXY番号からの緯度、経度を求める
    Private Sub Get_TileMap_IdoKedo(ByVal ZoomLevel As Integer, ByVal X As Integer, ByVal Y As Integer, ByRef TileLatLonBox As strLatLonBox)
        ' Longitude edges come straight from the column. At zoom 2, column 1 spans -90 to 0, and
        ' the unwrapped column 4 spans 180 to 270, which places it east of the 180° meridian.
        TileLatLonBox.NorthWest.Longitude = CSng((X / (2 ^ ZoomLevel)) * 360 - 180)
        TileLatLonBox.SouthEast.Longitude = CSng(((X + 1) / (2 ^ ZoomLevel)) * 360 - 180)
        Dim mercatorY As Double
        ' mercatorY runs from -π at the top row to π at the bottom. Latitude is then
        ' 2 * atan(e^-mercatorY) in degrees minus 90. For row 0 at zoom 1 that is about 85.05.
        mercatorY = (Y / 2 ^ ZoomLevel) * 2 * Math.PI - Math.PI
        ' Row 1 at zoom 1 has mercatorY 0, so its north edge is 2 * 45 - 90 = 0 degrees, the
        ' equator.
        TileLatLonBox.NorthWest.Latitude = CSng(2 * Math.Atan(Math.Exp(-mercatorY)) * 180 / Math.PI - 90)
        mercatorY = (Y + 1) / (2 ^ ZoomLevel) * 2 * Math.PI - Math.PI
        ' The south edge uses the next row's top edge. For row 1 at zoom 1, mercatorY is π and the
        ' edge is about -85.05, the mirror of row 0's north edge.
        TileLatLonBox.SouthEast.Latitude = CSng(2 * Math.Atan(Math.Exp(-mercatorY)) * 180 / Math.PI - 90)
    End Sub

    ''' <summary>
    ''' Columns are adjusted once, not fully wrapped: a negative X is mirrored to -X, and an X past
    ''' the end has 2^zoom subtracted. Rows are clamped. At zoom 2, X = 4 becomes 0, X = 5 becomes
    ''' 1, X = -1 becomes 1, Y = -1 becomes 0, and Y = 5 becomes 3.
    ''' </summary>
    Private Sub check_TileMap_XY(ByVal ZoomLevel As Integer, ByRef X As Integer, ByRef Y As Integer)
        If X < 0 Then X = 0 - X
        If X > 2 ^ ZoomLevel - 1 Then X = X - 2 ^ ZoomLevel
        If Y < 0 Then Y = 0
        If Y > 2 ^ ZoomLevel - 1 Then Y = 2 ^ ZoomLevel - 1
    End Sub
End Class
