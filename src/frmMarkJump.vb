Public Class frmMarkJump
    ''' <summary>
    ''' 先頭からMark_n個の目印の名前を一覧にする（一覧の番号＝MarkListの番号）
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal MarkList() As Mark_Info, ByVal Mark_n As Integer) As DialogResult
        lstMark.Items.Clear()
        For i As Integer = 0 To Mark_n - 1
            lstMark.Items.Add(MarkList(i).name)
        Next
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' 選択された目印の番号
    ''' </summary>
    Public Function getResult() As Integer
        Return lstMark.SelectedIndex
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If lstMark.SelectedIndex = -1 Then
            MsgBox("ジャンプする目印を選択してください。", vbExclamation)
            Exit Sub
        End If
        ' OK closes the dialog only here, after the check: under Mono a button's DialogResult
        ' raises FormClosing before its Click handler runs, so the CloseCancelF way cannot keep
        ' the dialog open there.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
