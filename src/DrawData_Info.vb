''' <summary>
''' Groups a Visible flag and FileName with a kjmap_DrawData_Info array that stays Nothing until
''' assigned.
''' </summary>
Public Structure DrawData_Info
    Dim Visible As Boolean
    Dim FileName As String
    Dim Data() As kjmap_DrawData_Info

End Structure
