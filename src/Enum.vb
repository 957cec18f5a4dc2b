''' <summary>
''' Enumerations shared across the program, each backed by Integer unless declared As Short, as
''' enmProjection_Info, enmSize, enmEdge_Pattern, enmJoinPattern, enmLineCrossPattern,
''' enmLinePattern and enmLineConnect are. Several reserve -1 for a "none" member: Zahyo_System_No,
''' Zahyo_No_Mode, prjNo, NotDeffinition, InVisible and mhNonMesh. A field of any of these types
''' starts at 0, not at its -1 member. So a fresh structure holding enmShape reads PointShape, and
''' one holding enmProjection_Info reads prjSanson, until the field is set.
''' </summary>
Public Enum enmZahyo_System_Info
    Zahyo_System_No = -1
    Zahyo_System_tokyo = 0
    Zahyo_System_World = 1
End Enum
Public Enum enmZahyo_mode_info
    Zahyo_No_Mode = -1
    Zahyo_Ido_Keido = 0
    Zahyo_HeimenTyokkaku = 1
End Enum
Public Enum enmProjection_Info As Short
    prjNo = -1
    prjSanson = 0
    prjSeikyoEntou = 1
    prjMercator = 2
    prjMiller = 3
    prjLambertSeisekiEntou = 4
End Enum
''' <summary>
''' シェイプ属性種類の定義。
''' PointShape=0:ポイントデータ、ポリゴンシェイプデータの中のポイントシェイプデータ
''' LineShape=1:ポリゴンシェイプデータ（ポリゴンをラインシェイプと表示）
''' PolygonShape=2:ポリゴンシェイプデータ（ポリゴンをポリゴンシェイプと表示）
''' [Extended]
''' </summary>
Public Enum enmShape
    ''' <summary>Extended</summary>
    NotDeffinition = -1
    ''' <summary>
    ''' PointShape=0:ポイントデータ、ポリゴンシェイプデータの中のポイントシェイプデータ
    ''' </summary>
    PointShape = 0
    ''' <summary>
    ''' LineShape=1:ポリゴンシェイプデータ（ポリゴンをラインシェイプと表示）
    ''' </summary>
    LineShape = 1
    ''' <summary>
    ''' PolygonShape=2:ポリゴンシェイプデータ（ポリゴンをポリゴンシェイプと表示）
    ''' </summary>
    PolygonShape = 2
End Enum


''' <summary>
''' JavaMap時代でのタイル属性（塗りつぶし属性）の定義
''' </summary>
Public Enum enmTilePattern
    ''' <summary>
    ''' Values run 0 to 9 without gaps, so an unset field reads Point.
    ''' </summary>
    Point = 0
    HorizontalLine = 1
    VerticalLine = 2
    DiagonalLineRightUp = 3
    DiagonalLineRightDown = 4
    CrossLine = 5
    Saltire = 6
    Blank = 7
    Paint = 8
    Mark = 9

End Enum
Public Enum enmSize As Short

    ''' <summary>
    ''' Sizes run from -2 to 2 around Medium at 0, so each step up or down changes the value by
    ''' exactly one.
    ''' </summary>
    VerySmall = -2
    Small = -1
    Medium = 0
    Large = 1
    VaryLarge = 2

End Enum

Public Enum chvValue_on_twoValue
    chvOuter = -1
    chvJust = 0
    chvIN = 1
End Enum

Public Enum cstLinePolygonRelationd
    cstOuter = -1
    cstCross = 0
    cstInner = 1
End Enum

''' <summary>
''' Keeps the -1, 0, 1 outer, cross and inner scale of cstLinePolygonRelationd and adds Inclusion 2
''' and Equal 3.
''' </summary>
Public Enum cstRectangle_Cross
    cstOuter = -1
    cstCross = 0
    cstInner = 1
    cstInclusion = 2
    cstEqual = 3
End Enum

''' <summary>
''' Only -1 and 1 are defined, so the default value 0 names no member.
''' </summary>
Public Enum enmDirection
    Reverse = -1
    Forward = 1
End Enum

Public Enum enmEdge_Pattern As Short
    Round = 0
    Rectangle = 1
    Flat = 2
End Enum

Public Enum enmJoinPattern As Short
    Round = 0
    Bevel = 1
    Miter = 2
End Enum

Public Enum enmLineCrossPattern As Short
    Line = 0
    Circle = 1
    Rectangle = 2
    Mark = 3
End Enum

''' <summary>
''' 水平表示方法を表す.
''' </summary>
Public Enum enmHorizontalAlignment
    ''' <summary>
    ''' Center is 0, so an unset alignment reads Center rather than Left.
    ''' </summary>
    Left = -1
    Center = 0
    Right = 1
End Enum

''' <summary>
''' 垂直表示方法を表す.
''' </summary>
Public Enum enmVerticalAlignment
    Top = -1
    Center = 0
    Bottom = 1
End Enum
''' <summary>
''' 座標系の作成順列。
''' ZXY=0:Z-->X-->Yの順序で座標系の元を作成する。
''' ZYX=1:Z-->Y-->Xの順序で座標系の元を作成する。
''' </summary>
Public Enum enmXYZOrder
    ZXY = 0
    ZYX = 1
End Enum

Public Enum enmLinePattern As Short
    InVisible = -1
    Solid = 0
    BROKEN = 1
End Enum

Public Enum enmLineConnect As Short
    no = 0
    one = 1
    both = 2
    loopen = 3
End Enum

''' <summary>
''' GPS情報の格納座標系を表す
''' </summary>
Public Enum enmLatLonPrintPattern As Integer
    DegreeMinuteSecond = 0
    ''' <summary>
    ''' DecimalDegree has no explicit value and follows DegreeMinuteSecond as 1.
    ''' </summary>
    DecimalDegree
End Enum

Public Enum enmAttDataType
    Normal = 0
    Category = 1
    Strings = 2
    URL = 3
    URL_Name = 4
End Enum

''' <summary>
''' Numbering starts at 1, so a default 0 names no member.
''' </summary>
Public Enum SpatialPointType
    SinglePoint = 1
    SPILine = 2
    SPIRect = 3
End Enum
Public Enum enmMapFolder_Default_info
    MapFolder = 0
    LastAccesdFolder = 1
End Enum

''' <summary>
''' 表示元号について
''' </summary>
Public Enum enmEraPrinting
    AD = 0
    ''' <summary>
    ''' Japanese follows AD implicitly and equals 1.
    ''' </summary>
    Japanese
End Enum

''' <summary>
''' Mesh番号を取得可能にする情報
''' </summary>
Public Enum enmMesh_Number
    ''' <summary>
    ''' Levels run from mhFirst at 0 to mhOne_Tenth at 6, so an unset field reads mhFirst, not
    ''' mhNonMesh.
    ''' </summary>
    mhNonMesh = -1
    mhFirst = 0
    mhSecond = 1
    mhThird = 2
    mhHalf = 3
    mhQuarter = 4
    mhOne_Eighth = 5
    mhOne_Tenth = 6
End Enum
