''' <summary>
''' Holds x and y as String values, which start as Nothing.
''' </summary>
Public Structure strPointStrings

    Dim x As String

    Dim y As String

End Structure
