Public Structure Magnification
    ''' <summary>
    ''' X方向の移動量
    ''' </summary>
    Dim Xplus As Double
    ''' <summary>
    ''' Y方向の移動量
    ''' </summary>
    Dim YPlus As Double
    ''' <summary>
    ''' 倍率
    ''' </summary>
    Dim Mul As Double
End Structure
