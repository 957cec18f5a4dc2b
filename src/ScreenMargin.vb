''' <summary>
''' スクリーンの余白（ピクセル）
''' </summary>
Public Structure ScreenMargin
    Dim Left As Integer
    Dim Top As Integer
    Dim Right As Integer
    Dim Bottom As Integer

    ''' <summary>
    ''' The values are stored unchecked. Screen_info subtracts them from the PictureBox size and
    ''' clamps the inner area to at least 1 pixel.
    ''' </summary>
    Public Sub New(ByVal _Left As Integer, ByVal _Top As Integer, ByVal _Right As Integer, ByVal _Bottom As Integer)
        Left = _Left
        Top = _Top
        Right = _Right
        Bottom = _Bottom
    End Sub
End Structure
