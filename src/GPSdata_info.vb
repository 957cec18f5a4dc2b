''' <summary>
''' Holds latitude and longitude as whole degrees and minutes plus fractional seconds.
''' </summary>
Public Structure strLatLonDegreeMinuteSecond
    Dim LatitudeDMS As strDegreeMinuteSeconde
    Dim LongitudeDMS As strDegreeMinuteSeconde
End Structure

Public Structure strDegreeMinuteSeconde
    Dim Degree As Integer
    Dim Minute As Integer
    Dim Second As Single

End Structure
