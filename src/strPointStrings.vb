Public Structure strPointStrings

    ''' <summary>
    ''' These coordinates are held as text, and both start as Nothing rather than as empty strings.
    ''' </summary>
    Dim x As String

    Dim y As String

End Structure
