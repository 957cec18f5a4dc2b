Partial Public Class Form1
    '写真
    ''' <summary>
    ''' 写真ウィンドウを開く
    ''' </summary>
    ''' <param name="NearP">マウス位置に近い写真のpictureFileListの番号</param>
    ''' <param name="index">NearPの中の位置（サムネイルのTag）</param>
    Private Sub showPictureForm(ByVal NearP() As Integer, ByVal index As Integer)
        Dim frm As New frmPicture
        frm.Show(Me, pictureFileList(NearP(index)))
    End Sub
End Class
