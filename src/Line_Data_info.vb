''' <summary>
''' 線の属性
''' </summary>
Public Structure SolidLine_Data_Info
    ''' <summary>
    ''' 線の色
    ''' </summary>
    Dim Color As colorARGB
    ''' <summary>
    ''' 線幅
    ''' </summary>
    Dim Width As Single
End Structure

''' <summary>
''' Use_F switches these settings on, and pattern chooses among the enmLineCrossPattern values,
''' reading Line when left unset.
''' </summary>
Public Structure Optional_X_Line_Data_info
    Dim Use_F As Boolean
    Dim pattern As enmLineCrossPattern
    Dim Length As Single
    Dim Width As Single
    Dim Color As colorARGB
    Dim Interval As Single
    Dim TileMark As Tile_Mark_Property
End Structure

''' <summary>
''' P_Line_f, InnerColor_f, Center_Line_f and CenterLine_ParaLine_f are independent flags, all False
''' in a fresh value. P_CenterLine is a Line_Basic_Data_Info.
''' </summary>
Public Structure Parallel_Line_Data_info
    Dim P_Line_f As Boolean
    Dim Interval As Single
    Dim InnerColor_f As Boolean
    Dim InnerColor As colorARGB
    Dim Center_Line_f As Boolean
    Dim CenterLine_ParaLine_f As Boolean
    Dim P_CenterLine As Line_Basic_Data_Info
End Structure
