Public Class frmMark
    ''' <summary>
    ''' 編集中の目印（緯度経度はそのまま返す）
    ''' </summary>
    Dim Mark As Mark_Info

    Public Overloads Function ShowDialog(ByVal m As Mark_Info) As DialogResult
        Mark = m
        txtName.Text = m.name
        txtLatitude.Text = m.latlon.Latitude.ToString("0.000000")
        txtLongitude.Text = m.latlon.Longitude.ToString("0.000000")
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' 名前を変更した目印（緯度経度は元のまま）
    ''' </summary>
    Public Function getResult() As Mark_Info
        Dim m As Mark_Info = Mark
        m.name = txtName.Text
        Return m
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If txtName.Text.Trim = "" Then
            MsgBox("目印の名前を入力してください。", vbExclamation)
            Exit Sub
        End If
        ' OK closes the dialog only here, after the check: under Mono a button's DialogResult
        ' raises FormClosing before its Click handler runs, so the CloseCancelF way cannot keep
        ' the dialog open there.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
