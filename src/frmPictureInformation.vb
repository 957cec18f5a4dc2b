''' <summary>
''' 読み込んだ写真の情報を一覧表示する
''' </summary>
Public Class frmPictureInformation
    ''' <summary>
    ''' 写真一覧を表示
    ''' </summary>
    ''' <param name="owner">オーナーフォーム</param>
    ''' <param name="PictureNum">表示する写真数（PictureListの先頭から）</param>
    ''' <param name="PictureList">写真データリスト</param>
    Public Overloads Function ShowDialog(ByVal owner As IWin32Window, ByVal PictureNum As Integer, ByVal PictureList() As PictureFileListInfo) As DialogResult
        ' Redraw is suspended while the rows are added, and EndUpdate below repaints once.
        lvPicture.BeginUpdate()
        lvPicture.Items.Clear()
        ' Reads the first PictureNum entries, so PictureNum must not exceed the array length; 0
        ' leaves the list empty.
        For i As Integer = 0 To PictureNum - 1
            With PictureList(i)
                Dim item As New ListViewItem(IO.Path.GetFileName(.filename))
                ' 撮影日時のない写真はNothing（DateTime.MinValue）になっている
                If .Exif.time = Nothing Then
                    ' Sub-items must follow the ListView's column order, so a new column needs its
                    ' sub-item at the same place.
                    item.SubItems.Add("-")
                Else
                    item.SubItems.Add(.Exif.time.ToString())
                End If
                ' Six fixed decimals, so 35.68 shows as 35.680000.
                item.SubItems.Add(.Exif.LatLon.Latitude.ToString("0.000000"))
                item.SubItems.Add(.Exif.LatLon.Longitude.ToString("0.000000"))
                item.SubItems.Add(getValueString(.Exif.Direction))
                item.SubItems.Add(getValueString(.Exif.Altitude))
                item.SubItems.Add(.Exif.MakerName)
                item.SubItems.Add(.Exif.ModelName)
                lvPicture.Items.Add(item)
            End With
        Next
        lvPicture.EndUpdate()
        Return MyBase.ShowDialog(owner)
    End Function

    ''' <summary>
    ''' -9999（データなし）は"-"にする
    ''' </summary>
    Private Function getValueString(ByVal v As Single) As String
        ' Only exactly -9999 counts as missing; any other value, such as -9998.5, is printed with
        ' ToString.
        If v = -9999 Then
            Return "-"
        Else
            Return v.ToString()
        End If
    End Function
End Class
