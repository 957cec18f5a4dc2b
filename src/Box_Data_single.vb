''' <summary>
''' 単精度実数用座標範囲の定義
''' </summary>
Public Structure Box_Data_single
    ''' <summary>
    ''' The four edges are independent values, and nothing here orders left against right or top
    ''' against bottom.
    ''' </summary>
    Dim left As Single
    Dim top As Single
    Dim right As Single
    Dim bottom As Single

End Structure
