''' <summary>
''' Font_Property joins a body, a background tile and a frame line. Font_Body_Property holds colour,
''' size, style flags, name, Kakudo and fringe settings, while Font_Back_Property_ pairs a tile with
''' a line.
''' </summary>
Public Structure Font_Property
    Dim Body As Font_Body_Property
    Dim Tile As Tile_Property
    Dim frameLine As Line_Property
End Structure
Public Structure Font_Body_Property
    Dim Color As colorARGB
    Dim Size As Single

    Dim italic As Boolean
    Dim bold As Boolean
    Dim Underline As Boolean
    Dim Name As String

    Dim Kakudo As Integer

    Dim FringeF As Boolean
    Dim FringeWidth As Single
    Dim FringeColor As colorARGB
End Structure

Public Structure Font_Back_Property_
    Dim Tile As Tile_Property
    Dim Line As Line_Property
End Structure
