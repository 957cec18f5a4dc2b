Public Structure tilemapXML_info
    ''' <summary>
    ''' TileMapData stays Nothing until assigned, which is not the same as a zero-length array.
    ''' </summary>
    Dim TileMapData() As strTileMapData_Info
End Structure
