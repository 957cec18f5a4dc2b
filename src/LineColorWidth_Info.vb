Public Structure LineColorWidth_Info
    ''' <summary>
    ''' This uses System.Drawing.Color. A default value is Color.Empty with Width 0.
    ''' </summary>
    Dim color As System.Drawing.Color
    Dim Width As Single
End Structure
