Public Class clsKML
    Public Function Get_KMLFile(ByVal FileName As String, ByRef Data() As kjmap_DrawData_Info) As Boolean
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
End Class
