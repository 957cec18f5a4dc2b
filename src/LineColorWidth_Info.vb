''' <summary>
''' Holds a System.Drawing.Color with a Single width, unlike the colorARGB fields used elsewhere.
''' </summary>
Public Structure LineColorWidth_Info
    Dim color As System.Drawing.Color
    Dim Width As Single
End Structure
