Public Structure strExifProperty
    ''' <summary>
    ''' 時刻は世界標準時(UTC - Coordinated Universal Time）である
    ''' </summary>
    Dim time As DateTime

    Dim MakerName As String
    Dim ModelName As String

    Dim Size As Size
    Dim Orientation As Short

    Dim GPSflag As Boolean
    ''' <summary>
    ''' Grobal座標
    ''' </summary>
    Dim LatLon As strLatLon
    Dim Altitude As Single
    Dim Direction As Single

End Structure
