''' <summary>
''' Tile_Property picks an enmTilePattern, which reads Point when unset, plus line and density
''' settings and a BGCOLOR used with BGColFlag. Tile_Mark_Property mirrors Mark_Property's choices.
''' </summary>
Public Structure Tile_Property
    Dim TileCode As enmTilePattern
    Dim Line As Line_Property

    Dim Density As Single
    Dim BGColFlag As Boolean
    Dim BGCOLOR As colorARGB

    Dim TileMark As Tile_Mark_Property

End Structure

Public Structure Tile_Mark_Property
    Dim PrintMark As enmMarkPrintType
    Dim ShapeNumber As Short
    Dim wordmark As String
    Dim WordFontName As String
    Dim PictureNumber As Integer
    Dim Kakudo As Single

    Dim Mark_Line_Color As colorARGB
End Structure
