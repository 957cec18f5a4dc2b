Public Class frmMarkDelete
    Inherits Form
    Public Overloads Function ShowDialog(ByVal MarkList() As Mark_Info, ByVal Mark_n As Integer) As DialogResult
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
    Public Function getResults(ByRef MarkList() As Mark_Info) As Integer
        Throw New NotImplementedException 'PLACEHOLDER
    End Function
End Class
