''' <summary>
''' Wraps an array of strTileMapData_Info entries that stays Nothing until dimensioned.
''' </summary>
Public Structure tilemapXML_info
    Dim TileMapData() As strTileMapData_Info
End Structure
