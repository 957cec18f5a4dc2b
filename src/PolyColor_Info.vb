Public Structure PolyColor_Info
    Dim color As System.Drawing.Color

    ''' <summary>
    ''' fill and outline are independent, so a polygon can show either, both or neither.
    ''' </summary>
    Dim fill As Boolean
    Dim outline As Boolean

End Structure
