Partial Public Class Form1
    'データバージョン PLACEHOLDER
    Private Function ReadDataVersion() As Integer
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
    Private Sub WriteDataVersion(ByVal Version As Integer)
        Throw New NotImplementedException 'PLACEHOLDER
    End Sub
End Class
