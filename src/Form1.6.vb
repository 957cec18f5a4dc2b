Partial Public Class Form1
    '目印 PLACEHOLDER
    Private Sub Mark_Print(ByRef g As Graphics, ByRef ScrData As Screen_info)
    End Sub
    Private Function ReadMarkFile(ByVal FileName As String) As Boolean
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
    Private Function saveMarkFile(ByVal FileName As String) As Boolean
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
End Class
