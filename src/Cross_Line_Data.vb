Public Structure Cross_Line_Data
    ''' <summary>
    ''' Point is a System.Drawing.PointF, so the coordinate is held in single precision.
    ''' </summary>
    Dim BeforPoint As Integer
    Dim Point As PointF
End Structure
