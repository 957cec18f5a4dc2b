''' <summary>
''' On load shows the Form1 owner's AppTitle and the assembly version, so it needs a Form1 owner.
''' </summary>
Public Class frmVersionInfo

    'プログラム名とバージョンを表示する
    Private Sub frmVersionInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim frm As Form1 = CType(Me.Owner, Form1)
        lblTitle.Text = frm.AppTitle
        lblVersion.Text = "バージョン " & My.Application.Info.Version.ToString
    End Sub

End Class
