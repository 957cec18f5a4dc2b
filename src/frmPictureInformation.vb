Public Class frmPictureInformation
    Inherits Form
    Public Overloads Function ShowDialog(ByVal owner As IWin32Window, ByVal PictureNum As Integer, ByVal PictureList() As PictureFileListInfo) As DialogResult
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
End Class
