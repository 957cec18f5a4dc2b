''' <summary>
''' strMapList_Info gives a map name, box and note, and strID_TagList_info pairs an ID with a Tag.
''' </summary>
Public Structure strMapList_Info
    Dim name As String
    ''' <summary>
    ''' ここの座標系は経緯度である
    ''' </summary>
    Dim LatLonBox As strLatLonBox
    Dim note As String
End Structure
Public Structure strID_TagList_info
    Dim ID As String
    Dim Tag As String
End Structure
