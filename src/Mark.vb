''' <summary>
''' enmMarkPrintType chooses Mark, Word or Picture, and Mark_Property holds a field for each choice.
''' Mark_Info pairs a strLatLon position with a name.
''' </summary>
Public Enum enmMarkPrintType
    Mark = 0
    Word = 1
    Picture = 2
End Enum

Public Structure Mark_Info
    Dim latlon As strLatLon
    Dim name As String
End Structure

Public Structure Mark_Property
    Dim PrintMark As enmMarkPrintType
    Dim ShapeNumber As Short
    Dim Tile As Tile_Property
    Dim Line As Line_Property
    Dim wordmark As String
    Dim WordFont As Font_Property
    Dim PictureNumber As Integer
End Structure
