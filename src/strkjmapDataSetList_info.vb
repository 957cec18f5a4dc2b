''' <summary>
''' strkjmapDataSetList_info names a data set with folder, certification and centre, plus untyped
''' ArrayLists that stay Nothing until created. strkjmapDataSetAge_Info gives a folder, year span,
''' scale and MapList.
''' </summary>
Public Structure strkjmapDataSetList_info
    Dim name As String
    Dim folderName As String
    Dim certification As String

    ''' <summary>
    ''' 経緯度による地球上での中心点
    ''' </summary>
    Dim centerLatLon As strLatLon

    ''' <summary>
    ''' MapType
    ''' </summary>
    Dim useMapType As ArrayList
    Dim AgeDataSet As ArrayList
End Structure

Public Structure strkjmapDataSetAge_Info
    Dim FolderName As String
    Dim StartYear As Integer
    Dim EndYear As Integer
    Dim Scale As String
    Dim MapList As ArrayList
End Structure
