Public Class frmMarkJump
    Inherits Form
    Public Overloads Function ShowDialog(ByVal MarkList() As Mark_Info, ByVal Mark_n As Integer) As DialogResult
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
    Public Function getResult() As Integer
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
End Class
