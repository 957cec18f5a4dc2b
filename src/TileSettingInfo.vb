''' <summary>
''' Holds tile map IDs, visibility, transparency flag and alpha value.
''' </summary>
Public Structure TileSettingInfo
    Dim TileMapID As String
    Dim TileMapIDSub As String ''レーダー用途追加
    Dim Visble As Boolean
    Dim TransparentF As Boolean
    Dim AlphaValue As Integer
End Structure
