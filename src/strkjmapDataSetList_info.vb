''' <summary>
''' useMapType and AgeDataSet are untyped ArrayLists that start as Nothing, so Add on a fresh
''' instance throws NullReferenceException.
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
    ''' <summary>
    ''' MapList is an untyped ArrayList that is Nothing until created.
    ''' </summary>
    Dim MapList As ArrayList
End Structure
