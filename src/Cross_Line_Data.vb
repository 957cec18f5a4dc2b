''' <summary>
''' Pairs a PointF with an Integer kept in BeforPoint.
''' </summary>
Public Structure Cross_Line_Data
    Dim BeforPoint As Integer
    Dim Point As PointF
End Structure
