''' <summary>
''' kjmap_DrawData_Info holds one named item with enmShape, bounding box and styles. linePoint is an
''' array of point arrays, and numofLine is stored separately from it.
''' </summary>
Public Structure kjmap_DrawData_Info
    Dim name As String
    Dim description As String
    Dim Folder As String
    Dim shape As enmShape
    Dim numofLine As Integer
    Dim linePoint() As lineCoords_info
    Dim Rect As strLatLonBox
    Dim LineStyle As LineColorWidth_Info
    Dim PolyStyle As PolyColor_Info
End Structure

Public Structure lineCoords_info
    Dim Point() As strLatLon
End Structure
