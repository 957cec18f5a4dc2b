Public Class frmMarkDelete

    ''' <summary>
    ''' 先頭からMark_n個の目印の名前をチェックボックス付きで一覧にする（一覧の番号＝MarkListの番号）
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal MarkList() As Mark_Info, ByVal Mark_n As Integer) As DialogResult
        chkMark.Items.Clear()
        For i As Integer = 0 To Mark_n - 1
            chkMark.Items.Add(MarkList(i).name)
        Next
        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' チェックされた目印をMarkListから除き、残りを順に詰めて、残った目印の数を返す
    ''' </summary>
    Public Function getResults(ByRef MarkList() As Mark_Info) As Integer
        Dim n As Integer = 0
        For i As Integer = 0 To chkMark.Items.Count - 1
            If chkMark.GetItemChecked(i) = False Then
                MarkList(n) = MarkList(i)
                n += 1
            End If
        Next
        ' Like mnuDeleteMark, the array keeps its length; slots from the returned count on are
        ' stale.
        Return n
    End Function
End Class
