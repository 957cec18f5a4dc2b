Public Structure DrawData_Info
    Dim Visible As Boolean
    Dim FileName As String
    ''' <summary>
    ''' Data is Nothing until assigned. Copying this structure copies only the array reference, so
    ''' both copies share the same elements.
    ''' </summary>
    Dim Data() As kjmap_DrawData_Info

End Structure
