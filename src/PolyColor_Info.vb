''' <summary>
''' Pairs a System.Drawing.Color with independent fill and outline flags, so both or neither may be
''' set.
''' </summary>
Public Structure PolyColor_Info
    Dim color As System.Drawing.Color

    Dim fill As Boolean
    Dim outline As Boolean

End Structure
