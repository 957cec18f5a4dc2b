Partial Public Class Form1
    'KML/GPX図形 PLACEHOLDER
    Private Sub DrawGraphicObject(ByRef g As Graphics, ByRef ScrData As Screen_info)
    End Sub
End Class
