' Edits a caller-supplied list of drawing-data entries through a checked list box. ShowDialog
' fills the box from the list, and the buttons then load KML/KMZ/GPX files, delete and reorder
' entries, and copy GPX coordinates to the clipboard. The check marks set each entry's Visible
' flag. Row i of the box and entry i of the list describe the same file, so each handler changes
' both collections at the same index. The form keeps the caller's ArrayList object itself, so the
' caller sees every edit after the dialog closes.
Imports System.Windows.Forms
Public Class frmDrawData
    Private CloseCancelF As Boolean
    Private DrawDataArrayList As ArrayList
    ''' <summary>
    ''' A close with reason None is cancelled once when CloseCancelF is set, and the flag is cleared
    ''' so the next such close goes through; UserClosing falls into an empty case and is left alone.
    ''' </summary>
    Private Sub frmDrawData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
            Case CloseReason.None
                If CloseCancelF Then
                    CloseCancelF = False
                    e.Cancel = True
                Else
                    e.Cancel = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Rows are added in list order with their saved check state, which sets up the index pairing
    ''' that every other handler relies on.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef owner As IWin32Window, ByRef _DrawDataArrayList As ArrayList) As System.Windows.Forms.DialogResult
        Dim i As Integer
        Dim Info As DrawData_Info
        DrawDataArrayList = _DrawDataArrayList
        For i = 0 To DrawDataArrayList.Count - 1
            Info = DrawDataArrayList(i)
            chkFileList.Items.Add(Info.FileName, Info.Visible)
        Next
        Return ShowDialog(owner)
    End Function
    Private Sub btnAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFile.Click
        Dim ofile As OpenFileDialog
        Dim kml As clsKML
        Dim gpx As clsGPX
        Dim Info As DrawData_Info
        Dim Data() As kjmap_DrawData_Info
        Dim ext As String
        ofile = New OpenFileDialog
        ofile.Filter = "kml/kmz/gpxファイル(*.kml,*.kmz,*.gpx)|*.kml;*.kmz;*.gpx"
        If ofile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Upper-casing lets ".kml" or ".Gpx" match the cases below; any other extension adds
            ' nothing.
            ext = UCase(System.IO.Path.GetExtension(ofile.FileName))
            Select Case ext
                Case ".KML", ".KMZ"
                    kml = New clsKML
                    ' An entry is added only when the loader returns True, with the file name
                    ' stripped of its folder and shown checked.
                    If kml.Get_KMLFile(ofile.FileName, Data) = True Then
                        Info.Data = Data
                        Info.Visible = True
                        Info.FileName = System.IO.Path.GetFileName(ofile.FileName)
                        DrawDataArrayList.Add(Info)
                        chkFileList.Items.Add(Info.FileName, Info.Visible)
                    End If
                Case ".GPX"
                    gpx = New clsGPX
                    If gpx.Get_GPXFile(ofile.FileName, Data) = True Then
                        Info.Data = Data
                        Info.Visible = True
                        Info.FileName = System.IO.Path.GetFileName(ofile.FileName)
                        DrawDataArrayList.Add(Info)
                        chkFileList.Items.Add(Info.FileName, Info.Visible)
                    End If
            End Select
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim Info As DrawData_Info
        Dim pos As Integer
        pos = chkFileList.SelectedIndex
        ' -1 means no row is selected.
        If pos = -1 Then Exit Sub
        Info = DrawDataArrayList(pos)
        If MsgBox(Info.FileName & "を削除します。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            DrawDataArrayList.RemoveAt(pos)
            chkFileList.Items.RemoveAt(pos)
        End If
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Dim Info As DrawData_Info
        Dim pos As Integer
        pos = chkFileList.SelectedIndex
        ' Row 0 cannot move up. For example, pos = 2 moves that entry to index 1 and pushes the
        ' old index-1 entry down to 2.
        If pos = 0 Or pos = -1 Then Exit Sub
        Info = DrawDataArrayList(pos)
        DrawDataArrayList.RemoveAt(pos)
        chkFileList.Items.RemoveAt(pos)
        ' The list is updated before the box so that the ItemCheck raised by SetItemChecked reads
        ' the moved entry at its new index. The re-inserted row starts unchecked, so its check
        ' state is restored from Visible.
        DrawDataArrayList.Insert(pos - 1, Info)
        chkFileList.Items.Insert(pos - 1, Info.FileName)
        chkFileList.SetItemChecked(pos - 1, Info.Visible)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Dim Info As DrawData_Info
        Dim pos As Integer
        pos = chkFileList.SelectedIndex
        ' The last row cannot move down; otherwise this mirrors btnUp with pos + 1.
        If pos = chkFileList.Items.Count - 1 Or pos = -1 Then Exit Sub
        Info = DrawDataArrayList(pos)
        DrawDataArrayList.RemoveAt(pos)
        chkFileList.Items.RemoveAt(pos)
        DrawDataArrayList.Insert(pos + 1, Info)
        chkFileList.Items.Insert(pos + 1, Info.FileName)
        chkFileList.SetItemChecked(pos + 1, Info.Visible)
    End Sub

    Private Sub chkFileList_ItemCheck(ByVal sender As System.Object, ByVal e As ItemCheckEventArgs) Handles chkFileList.ItemCheck
        Dim Info As DrawData_Info
        Dim pos As Integer
        ' The row whose check changes, not the selected row: adding a checked row raises ItemCheck too.
        pos = e.Index
        If pos = -1 Then Exit Sub
        Info = DrawDataArrayList(pos)
        ' ItemCheck fires before the check state changes, so the new visibility comes from the event.
        Info.Visible = (e.NewValue = CheckState.Checked)
        ' Stores the updated Info back at the same index so the list keeps the new visibility.
        DrawDataArrayList(pos) = Info
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim pos As Integer
        Dim ii, iii, iy As Integer
        Dim Info As DrawData_Info
        Dim str As String
        pos = chkFileList.SelectedIndex
        If pos = -1 Then Exit Sub
        Info = DrawDataArrayList(pos)
        ' The check uses the extension of the stored file name, so only entries loaded from GPX
        ' files are exported.
        If System.IO.Path.GetExtension(Info.FileName).ToUpper <> ".GPX" Then
            MsgBox("GPXファイルしかできません。", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' The output is tab-separated: the file name, a latitude/longitude header, then one row
        ' per point.
        str = Info.FileName & vbCrLf
        str = str & "緯度" & vbTab & "経度" & vbCrLf
        For ii = 0 To Info.Data.Length - 1
            With Info.Data(ii)
                ' Only line shapes are exported. Each of their numofLine lines contributes all of
                ' its points, and a blank line separates one shape from the next.
                Select Case .shape
                    Case enmShape.LineShape
                        For iy = 0 To .numofLine - 1
                            With .linePoint(iy)
                                For iii = 0 To .Point.Length - 1
                                    str = str & .Point(iii).Latitude.ToString & vbTab & .Point(iii).Longitude.ToString & vbCrLf
                                Next
                            End With
                        Next
                        str = str & vbCrLf
                End Select
            End With
        Next
        Clipboard.SetText(str)
        MsgBox("クリップボードに" & Info.FileName & "の緯度経度を出力しました。")

    End Sub
End Class
