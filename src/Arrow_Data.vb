Public Structure Arrow_Data
    Dim Start_Arrow_F As Boolean
    Dim End_Arrow_F As Boolean
    ''' <summary>
    ''' 矢印の種類
    ''' 0:通常のグラフィックスの矢印
    ''' 1:#1矢印Square
    ''' 2:#2矢印H-Line
    ''' 3:#3矢印Circle
    ''' 4:#4分岐点(円)
    ''' 5:#5矢印開放
    ''' 6:#6交点(矢印片方)
    ''' </summary>
    Dim Type As Integer
    ''' <summary>
    ''' 矢印の形状
    ''' </summary>
    Dim Kakudo As Single
    ''' <summary>
    ''' 矢印の始点側（Start_Arrow_F=Trueの場合）における、線幅に対する矢印の幅の比率
    ''' (共通部分をWとし、通常には2Wまた1.5W等が該当する）
    ''' </summary>
    Dim LWidthRatio As Single
    ''' <summary>
    ''' 矢印の始点側（Start_Arrow_F=Trueの場合）における、線幅に対する矢印の幅の始点側（Start_Arrow_F=Trueの場合）における、線幅に対する矢印の幅の増分
    ''' Ratioに関してWidthPlusの意味そのものが変わらず共通部分をWとし、矢印部分をWW+Wとし定義しています。
    ''' 従ってRatioのとき、WidthPlusは1が適正。
    ''' 例えば最大幅を20の場合、WidthPlusは19/LWidthRatio比率となります。
    ''' </summary>
    Dim WidthPlus As Single
End Structure
