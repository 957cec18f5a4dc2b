Partial Public Class Form1
    '写真 PLACEHOLDER
    Private Sub showPictureForm(ByVal NearP() As Integer, ByVal index As Integer)
        Throw New NotImplementedException 'PLACEHOLDER
    End Sub
End Class
