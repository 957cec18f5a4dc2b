''' <summary>
''' Use_F and Print_f are separate flags, both False in a new value.
''' </summary>
Public Structure OptionalLine_Data_info
    Dim Use_F As Boolean
    Dim Print_f As Boolean
    Dim Length As Single
    Dim Width As Single
    Dim Color As colorARGB
End Structure
