''' <summary>
''' ComboBoxの拡張
''' </summary>
Public Class ComboBoxEx
    Inherits ComboBox

    ''' <summary>
    ''' Trueのとき、"*"の入力で全文を選択する
    ''' </summary>
    Public Property AsteriskSelectEnabled As Boolean

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        If AsteriskSelectEnabled AndAlso e.KeyChar = "*"c Then
            SelectAll()
            ' Handled keeps the asterisk out of the text, but the base call still runs, so
            ' KeyPress handlers still see the key.
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub
End Class
