Public Structure OptionalLine_Data_info
    ''' <summary>
    ''' Use_F and Print_f are separate flags, and both start False.
    ''' </summary>
    Dim Use_F As Boolean
    Dim Print_f As Boolean
    Dim Length As Single
    Dim Width As Single
    Dim Color As colorARGB
End Structure
